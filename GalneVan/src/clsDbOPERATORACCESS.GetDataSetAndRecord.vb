' Reads rows of the OPERATORACCESS table (operator code, access ID and granted flag) through
' ADO.NET, returning either a typed dataset or a single typed row. Filters come either as the two
' fixed key values or as a ParamArray of SqlParameter. For the ParamArray form, each parameter
' name without its '@' becomes a column name, and the conditions are joined with AND in a WHERE
' clause. The Like variants compare string-valued parameters with LIKE instead of =. Dataset
' methods open and close their own connection from g_strConnectionString, while the GetDataRow
' methods run on a connection the caller passes in. Every method logs failures through a
' TraceObject, rethrows thread aborts unchanged, and wraps any other error in an
' ApplicationException that keeps the original as InnerException.
Imports System.Data.SqlClient
Imports GalneVan.modPerformance

' ****************************************************************************************
'                                        DATA CLASS FOR TABLE "OPERATORACCESS"
' ****************************************************************************************
Partial Public NotInheritable Class clsDbOPERATORACCESS
	' ------------------------------------------------------------------------------------
	' Table/Columns	[OPERATORACCESS]
	'
	' [fldOperatorCode] [smallint]          NOT NULL,
	' [fldAccessID]     [bigint]           	NOT NULL,
	' [fldOperatorAccessGranted] [bit]     NOT NULL,
	'
	' No Primary Key
	' ------------------------------------------------------------------------------------


#Region "SELECT..."

	' ------------------------------------------------------------------------------------
	' GetDataSetSort
	' ------------------------------------------------------------------------------------
	Friend Overloads Shared Function GetDataSetSort(ByVal strOrderBy As _
	 String) As clsDsOPERATORACCESS
		' Returns every row of the table, sorted by strOrderBy, in a new typed dataset; the
		' TraceObject is disposed only after the Return below has produced its value.
		Using trace As New TraceObject
			Dim dsOPERATORACCESS As clsDsOPERATORACCESS

			Try

				Dim strSQL As String
				' strOrderBy is pasted into the SQL text as is, so it must be a complete ORDER BY
				' list such as "[fldAccessID] DESC"; an empty string leaves a bare ORDER BY, which
				' fails on the server and reaches the caller wrapped by the general Catch.
				strSQL = "SELECT [fldOperatorCode], [fldAccessID], " & _
				 "[fldOperatorAccessGranted] " & _
				 "FROM [OPERATORACCESS] ORDER BY " & strOrderBy

				' NOTE: Connection Timeout error appears to be set to shorter period of time than command timeout, hence, using 5 for the command timeout (in seconds)
				Using scConnection As New SqlConnection(g_strConnectionString)

					' Because the connection is already open, Fill neither opens nor closes it, so
					' it stays open until the Close below or End Using.
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 5

						Using daData As New SqlDataAdapter(scCommand)
							' The dataset is created only once the command is built, so if any
							' earlier step throws, the method leaves through a Catch and the
							' unassigned variable is never returned.
							dsOPERATORACCESS = New clsDsOPERATORACCESS
							' Passing "OPERATORACCESS" as the source table name makes Fill load
							' the rows into the dataset table of that name rather than into a
							' default "Table".
							daData.Fill(dsOPERATORACCESS, "OPERATORACCESS")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch excError As System.Threading.ThreadAbortException
				' Thread aborts are logged and rethrown as they are, so the general handler below
				' never turns them into an ApplicationException.
				trace.Exception(excError)
				Throw
			Catch excError As Exception
				trace.Exception(excError)

				' Any other failure, including a command that runs past its 5-second timeout,
				' surfaces as an ApplicationException whose message carries the provider's text
				' and whose InnerException is the original error.
				Throw New ApplicationException( _
				 "clsDbOPERATORACCESS.GetDataSet: Error retrieving data from " & _
				 "table ""OPERATORACCESS"": " & excError.Message, excError)
			End Try

			Return dsOPERATORACCESS
		End Using
	End Function

	' ------------------------------------------------------------------------------------
	' GetDataSet
	' ------------------------------------------------------------------------------------
	Friend Overloads Shared Function GetDataSet(ByVal ParamArray aspParams() As _
	 SqlParameter) As clsDsOPERATORACCESS
		' Returns the rows that match every supplied parameter by equality; called with no
		' parameters, it returns the whole table.
		Using trace As New TraceObject
			Dim dsOPERATORACCESS As clsDsOPERATORACCESS

			Try

				Dim strSQL As String
				Dim spParameter As SqlParameter

				' Build SELECT query.
				Dim astrWhere As New List(Of String)
				strSQL = "SELECT [fldOperatorCode], [fldAccessID], " & _
				 "[fldOperatorAccessGranted] FROM " & _
				 "[OPERATORACCESS]"
				' Each parameter name doubles as a column name, so it must match a column of the
				' table exactly, apart from the '@'.
				For Each spParameter In aspParams
					' This ApplicationException is thrown inside the Try, so the caller receives
					' it wrapped a second time by the general Catch, with the retrieval-error
					' prefix added.
					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. " &
						 "Parameter: " & spParameter.ParameterName)
					End If
					' Trim strips '@' from both ends of the name, so "@fldAccessID" becomes
					' "[fldAccessID] = @fldAccessID".
					astrWhere.Add("[" & spParameter.ParameterName.Trim( _
					 New Char() {"@"c}) & "] = " & spParameter.ParameterName)
				Next
				' With @fldOperatorCode and @fldAccessID supplied, the query ends in "WHERE
				' [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"; with an
				' empty array, the WHERE clause is left out.
				If astrWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If

				Using scConnection As New SqlConnection(g_strConnectionString)

					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 5
						' AddRange attaches the caller's own SqlParameter objects, and ADO.NET
						' refuses a parameter that already belongs to another command's
						' collection, so each call needs new parameter instances.
						scCommand.Parameters.AddRange(aspParams)

						Using daData As New SqlDataAdapter(scCommand)
							dsOPERATORACCESS = New clsDsOPERATORACCESS
							daData.Fill(dsOPERATORACCESS, "OPERATORACCESS")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch excError As System.Threading.ThreadAbortException
				trace.Exception(excError)
				Throw
			Catch excError As Exception
				trace.Exception(excError)

				Throw New ApplicationException( _
				 "clsDbOPERATORACCESS.GetDataSet: Error retrieving data from " & _
				 "table ""OPERATORACCESS"": " & excError.Message, excError)
			End Try

			Return dsOPERATORACCESS
		End Using
	End Function

	' ------------------------------------------------------------------------------------
	' GetDataSetSort
	' ------------------------------------------------------------------------------------
	Friend Overloads Shared Function GetDataSetSort(ByVal strOrderBy As _
	 String, ByVal ParamArray aspParams() As SqlParameter) _
	 As clsDsOPERATORACCESS
		' Filters exactly as GetDataSet with a ParamArray does, then sorts the result by
		' strOrderBy.
		Using trace As New TraceObject
			Dim dsOPERATORACCESS As clsDsOPERATORACCESS

			Try

				Dim strSQL As String
				Dim spParameter As SqlParameter

				' Build SELECT query.
				Dim astrWhere As New List(Of String)
				strSQL = "SELECT [fldOperatorCode], [fldAccessID], " & _
				 "[fldOperatorAccessGranted] FROM " & _
				 "[OPERATORACCESS]"
				For Each spParameter In aspParams
					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. " &
						 "Parameter: " & spParameter.ParameterName)
					End If
					astrWhere.Add("[" & spParameter.ParameterName.Trim( _
					 New Char() {"@"c}) & "] = " & spParameter.ParameterName)
				Next
				If astrWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If
				' ORDER BY has to follow WHERE in SQL, so it is appended only after the filter is
				' complete; strOrderBy goes in verbatim.
				strSQL &= " ORDER BY " & strOrderBy

				Using scConnection As New SqlConnection(g_strConnectionString)

					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 5
						scCommand.Parameters.AddRange(aspParams)

						Using daData As New SqlDataAdapter(scCommand)
							dsOPERATORACCESS = New clsDsOPERATORACCESS
							daData.Fill(dsOPERATORACCESS, "OPERATORACCESS")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch excError As System.Threading.ThreadAbortException
				trace.Exception(excError)
				Throw
			Catch excError As Exception
				trace.Exception(excError)

				Throw New ApplicationException( _
				 "clsDbOPERATORACCESS.GetDataSet: Error retrieving data from " & _
				 "table ""OPERATORACCESS"": " & excError.Message, excError)
			End Try

			Return dsOPERATORACCESS
		End Using
	End Function

	' ------------------------------------------------------------------------------------
	' GetDataSetLike
	' ------------------------------------------------------------------------------------
	Friend Overloads Shared Function GetDataSetLike(ByVal ParamArray aspParams() As _
	 SqlParameter) As clsDsOPERATORACCESS
		' Like GetDataSet with a ParamArray, except that string-valued parameters are matched with
		' LIKE.
		Using trace As New TraceObject
			Dim dsOPERATORACCESS As clsDsOPERATORACCESS

			Try

				Dim strSQL As String
				Dim spParameter As SqlParameter

				' Build SELECT query.
				Dim astrWhere As New List(Of String)
				strSQL = "SELECT [fldOperatorCode], [fldAccessID], " & _
				 "[fldOperatorAccessGranted] FROM " & _
				 "[OPERATORACCESS]"
				For Each spParameter In aspParams
					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. " &
						 "Parameter: " & spParameter.ParameterName)
					End If
					' The choice depends on the runtime type of Value, not on the parameter's
					' SqlDbType. A value of "1%" uses LIKE, so % and _ act as wildcards, while a
					' Short, a Long, a Boolean, DBNull or Nothing uses =.
					If TypeOf spParameter.Value Is String Then
						astrWhere.Add("[" & spParameter.ParameterName.Trim( _
						 New Char() {"@"c}) & "] LIKE " & spParameter.ParameterName)
					Else
						' Kinds can be mixed: @fldOperatorCode = 3 and @fldAccessID = "10%" give
						' "[fldOperatorCode] = @fldOperatorCode AND [fldAccessID] LIKE
						' @fldAccessID".
						astrWhere.Add("[" & spParameter.ParameterName.Trim( _
						 New Char() {"@"c}) & "] = " & spParameter.ParameterName)
					End If
				Next
				If astrWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If

				Using scConnection As New SqlConnection(g_strConnectionString)

					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 5
						scCommand.Parameters.AddRange(aspParams)

						Using daData As New SqlDataAdapter(scCommand)
							dsOPERATORACCESS = New clsDsOPERATORACCESS
							daData.Fill(dsOPERATORACCESS, "OPERATORACCESS")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch excError As System.Threading.ThreadAbortException
				trace.Exception(excError)
				Throw
			Catch excError As Exception
				trace.Exception(excError)

				Throw New ApplicationException( _
				 "clsDbOPERATORACCESS.GetDataSet: Error retrieving data from " & _
				 "table ""OPERATORACCESS"": " & excError.Message, excError)
			End Try

			Return dsOPERATORACCESS
		End Using
	End Function

	' ------------------------------------------------------------------------------------
	' GetDataSetLikeSort
	' ------------------------------------------------------------------------------------
	Friend Overloads Shared Function GetDataSetLikeSort(ByVal strOrderBy As _
	 String, ByVal ParamArray aspParams() As SqlParameter) _
	 As clsDsOPERATORACCESS
		' Combines the LIKE-or-equals filter of GetDataSetLike with the verbatim ORDER BY of
		' GetDataSetSort.
		Using trace As New TraceObject
			Dim dsOPERATORACCESS As clsDsOPERATORACCESS

			Try

				Dim strSQL As String
				Dim spParameter As SqlParameter

				' Build SELECT query.
				Dim astrWhere As New List(Of String)
				strSQL = "SELECT [fldOperatorCode], [fldAccessID], " & _
				 "[fldOperatorAccessGranted] FROM " & _
				 "[OPERATORACCESS]"
				For Each spParameter In aspParams
					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. " &
						 "Parameter: " & spParameter.ParameterName)
					End If
					' String values get LIKE and all other values get =, exactly as in
					' GetDataSetLike.
					If TypeOf spParameter.Value Is String Then
						astrWhere.Add("[" & spParameter.ParameterName.Trim( _
						 New Char() {"@"c}) & "] LIKE " & spParameter.ParameterName)
					Else
						astrWhere.Add("[" & spParameter.ParameterName.Trim( _
						 New Char() {"@"c}) & "] = " & spParameter.ParameterName)
					End If
				Next
				If astrWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If
				' The ORDER BY is appended after the optional WHERE, so with no parameters this
				' simply sorts the whole table.
				strSQL &= " ORDER BY " & strOrderBy

				Using scConnection As New SqlConnection(g_strConnectionString)

					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 5
						scCommand.Parameters.AddRange(aspParams)

						Using daData As New SqlDataAdapter(scCommand)
							dsOPERATORACCESS = New clsDsOPERATORACCESS
							daData.Fill(dsOPERATORACCESS, "OPERATORACCESS")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch excError As System.Threading.ThreadAbortException
				trace.Exception(excError)
				Throw
			Catch excError As Exception
				trace.Exception(excError)

				Throw New ApplicationException( _
				 "clsDbOPERATORACCESS.GetDataSet: Error retrieving data from " & _
				 "table ""OPERATORACCESS"": " & excError.Message, excError)
			End Try

			Return dsOPERATORACCESS
		End Using
	End Function

	' ------------------------------------------------------------------------------------
	' GetDataSet
	' ------------------------------------------------------------------------------------
	Friend Overloads Shared Function GetDataSet(ByVal shtfldOperatorCode As Short, _
	 ByVal lngfldAccessID As Long) As clsDsOPERATORACCESS
		' Returns the rows whose operator code and access ID both equal the given values; the
		' result may hold zero or several rows, since the query does not assume the pair is
		' unique.
		Using trace As New TraceObject
			Dim dsOPERATORACCESS As clsDsOPERATORACCESS

			Try

				Dim strSQL As String
				strSQL = "SELECT [fldOperatorCode], [fldAccessID], " & _
				 "[fldOperatorAccessGranted] " & _
				 "FROM [OPERATORACCESS] " & _
				 "WHERE [fldOperatorCode] = @fldOperatorCode AND " & _
				 "[fldAccessID] = @fldAccessID"

				Using scConnection As New SqlConnection(g_strConnectionString)

					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 5
						' AddWithValue infers the SQL type from the .NET type, so Short is sent as
						' smallint and Long as bigint, matching the column types listed at the top
						' of the class.
						scCommand.Parameters.AddWithValue("@fldOperatorCode", _
						 shtfldOperatorCode)
						scCommand.Parameters.AddWithValue("@fldAccessID", _
						 lngfldAccessID)

						Using daData As New SqlDataAdapter(scCommand)
							dsOPERATORACCESS = New clsDsOPERATORACCESS
							daData.Fill(dsOPERATORACCESS, "OPERATORACCESS")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch excError As System.Threading.ThreadAbortException
				trace.Exception(excError)
				Throw
			Catch excError As Exception
				trace.Exception(excError)

				Throw New ApplicationException( _
				 "clsDbOPERATORACCESS.GetDataSet: Error retrieving data from " & _
				 "table ""OPERATORACCESS"": " & excError.Message, excError)
			End Try

			Return dsOPERATORACCESS
		End Using
	End Function

	' ------------------------------------------------------------------------------------
	' GetDataSetSort
	' ------------------------------------------------------------------------------------
	Friend Overloads Shared Function GetDataSetSort(ByVal strOrderBy As _
	 String, ByVal shtfldOperatorCode As Short, _
	 ByVal lngfldAccessID As Long) As clsDsOPERATORACCESS
		' Same fixed two-key filter as GetDataSet(Short, Long), with strOrderBy appended.
		Using trace As New TraceObject
			Dim dsOPERATORACCESS As clsDsOPERATORACCESS

			Try

				Dim strSQL As String
				' Both key columns are pinned by the WHERE, so the sort can only reorder rows that
				' share this pair.
				strSQL = "SELECT [fldOperatorCode], [fldAccessID], " & _
				 "[fldOperatorAccessGranted] " & _
				 "FROM [OPERATORACCESS] " & _
				 "WHERE [fldOperatorCode] = @fldOperatorCode AND " & _
				 "[fldAccessID] = @fldAccessID " & _
				 "ORDER BY " & strOrderBy

				Using scConnection As New SqlConnection(g_strConnectionString)

					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 5
						scCommand.Parameters.AddWithValue("@fldOperatorCode", _
						 shtfldOperatorCode)
						scCommand.Parameters.AddWithValue("@fldAccessID", _
						 lngfldAccessID)

						Using daData As New SqlDataAdapter(scCommand)
							dsOPERATORACCESS = New clsDsOPERATORACCESS
							daData.Fill(dsOPERATORACCESS, "OPERATORACCESS")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch excError As System.Threading.ThreadAbortException
				trace.Exception(excError)
				Throw
			Catch excError As Exception
				trace.Exception(excError)

				Throw New ApplicationException( _
				 "clsDbOPERATORACCESS.GetDataSet: Error retrieving data from " & _
				 "table ""OPERATORACCESS"": " & excError.Message, excError)
			End Try

			Return dsOPERATORACCESS
		End Using
	End Function

	' ------------------------------------------------------------------------------------
	' GetRecord
	' ------------------------------------------------------------------------------------
	Friend Overloads Shared Function GetRecord(ByVal shtfldOperatorCode As Short, _
	 ByVal lngfldAccessID As Long) As clsDsOPERATORACCESS
		' Runs the same query as GetDataSet(Short, Long) and returns a whole dataset, not a single
		' row; a missing pair yields an empty table rather than Nothing.
		Using trace As New TraceObject
			Dim dsOPERATORACCESS As clsDsOPERATORACCESS

			Try

				Dim strSQL As String
				strSQL = "SELECT [fldOperatorCode], [fldAccessID], " & _
				 "[fldOperatorAccessGranted] " & _
				 "FROM [OPERATORACCESS] " & _
				 "WHERE [fldOperatorCode] = @fldOperatorCode AND " & _
				 "[fldAccessID] = @fldAccessID"

				Using scConnection As New SqlConnection(g_strConnectionString)

					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 5
						scCommand.Parameters.AddWithValue("@fldOperatorCode", _
						 shtfldOperatorCode)
						scCommand.Parameters.AddWithValue("@fldAccessID", _
						 lngfldAccessID)

						Using daData As New SqlDataAdapter(scCommand)
							dsOPERATORACCESS = New clsDsOPERATORACCESS
							daData.Fill(dsOPERATORACCESS, "OPERATORACCESS")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch excError As System.Threading.ThreadAbortException
				trace.Exception(excError)
				Throw
			Catch excError As Exception
				trace.Exception(excError)

				' Only this message prefix sets it apart from GetDataSet(Short, Long), which lets
				' logs show which entry point failed.
				Throw New ApplicationException( _
				 "clsDbOPERATORACCESS.GetRecord: Error retrieving data from " & _
				 "table ""OPERATORACCESS"": " & excError.Message, excError)
			End Try

			Return dsOPERATORACCESS
		End Using
	End Function

	' ------------------------------------------------------------------------------------
	' GetRecord
	' ------------------------------------------------------------------------------------
	Friend Overloads Shared Function GetRecord(ByVal ParamArray aspParams() As _
	 SqlParameter) As clsDsOPERATORACCESS
		' Same equality filter built from parameter names as GetDataSet with a ParamArray; an
		' empty array returns every row, not a single record.
		Using trace As New TraceObject
			Dim dsOPERATORACCESS As clsDsOPERATORACCESS

			Try

				Dim strSQL As String
				Dim spParameter As SqlParameter

				' Build WHERE clause.
				Dim astrWhere As New List(Of String)
				strSQL = "SELECT [fldOperatorCode], [fldAccessID], " & _
				 "[fldOperatorAccessGranted] FROM " & _
				 "[OPERATORACCESS]"
				' Every name must begin with '@'; the first one that does not stops the loop
				' before any SQL is sent.
				For Each spParameter In aspParams
					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. " &
						 "Parameter: " & spParameter.ParameterName)
					End If
					astrWhere.Add("[" & spParameter.ParameterName.Trim( _
					 New Char() {"@"c}) & "] = " & spParameter.ParameterName)
				Next
				If astrWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If

				Using scConnection As New SqlConnection(g_strConnectionString)

					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 5
						scCommand.Parameters.AddRange(aspParams)

						Using daData As New SqlDataAdapter(scCommand)
							dsOPERATORACCESS = New clsDsOPERATORACCESS
							daData.Fill(dsOPERATORACCESS, "OPERATORACCESS")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch excError As System.Threading.ThreadAbortException
				trace.Exception(excError)
				Throw
			Catch excError As Exception
				trace.Exception(excError)

				Throw New ApplicationException( _
				 "clsDbOPERATORACCESS.GetRecord: Error retrieving data from " & _
				 "table ""OPERATORACCESS"": " & excError.Message, excError)
			End Try

			Return dsOPERATORACCESS
		End Using
	End Function

	' ------------------------------------------------------------------------------------
	' GetRecordLike
	' ------------------------------------------------------------------------------------
	Friend Overloads Shared Function GetRecordLike(ByVal ParamArray aspParams() As _
	 SqlParameter) As clsDsOPERATORACCESS
		' Same LIKE-or-equals filter as GetDataSetLike, returned as a dataset with the GetRecord
		' error prefix.
		Using trace As New TraceObject
			Dim dsOPERATORACCESS As clsDsOPERATORACCESS

			Try

				Dim strSQL As String
				Dim spParameter As SqlParameter

				' Build WHERE clause.
				Dim astrWhere As New List(Of String)
				strSQL = "SELECT [fldOperatorCode], [fldAccessID], " & _
				 "[fldOperatorAccessGranted] FROM " & _
				 "[OPERATORACCESS]"
				For Each spParameter In aspParams
					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. " &
						 "Parameter: " & spParameter.ParameterName)
					End If
					' Only a String Value switches the condition to LIKE; all other values keep
					' exact matching.
					If TypeOf spParameter.Value Is String Then
						astrWhere.Add("[" & spParameter.ParameterName.Trim( _
						 New Char() {"@"c}) & "] LIKE " & spParameter.ParameterName)
					Else
						astrWhere.Add("[" & spParameter.ParameterName.Trim( _
						 New Char() {"@"c}) & "] = " & spParameter.ParameterName)
					End If
				Next
				If astrWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If

				Using scConnection As New SqlConnection(g_strConnectionString)

					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 5
						scCommand.Parameters.AddRange(aspParams)

						Using daData As New SqlDataAdapter(scCommand)
							dsOPERATORACCESS = New clsDsOPERATORACCESS
							daData.Fill(dsOPERATORACCESS, "OPERATORACCESS")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch excError As System.Threading.ThreadAbortException
				trace.Exception(excError)
				Throw
			Catch excError As Exception
				trace.Exception(excError)

				Throw New ApplicationException( _
				 "clsDbOPERATORACCESS.GetRecord: Error retrieving data from " & _
				 "table ""OPERATORACCESS"": " & excError.Message, excError)
			End Try

			Return dsOPERATORACCESS
		End Using
	End Function

	' ------------------------------------------------------------------------------------
	' GetDataRow
	' ------------------------------------------------------------------------------------
	Friend Overloads Shared Function GetDataRow(ByVal scConnection As SqlConnection) As _
	 clsDbOPERATORACCESS.clsDrOPERATORACCESS
		' Loads the whole table on the caller's connection and returns its first row as a typed
		' row, or Nothing when the table is empty.
		Using trace As New TraceObject
			Dim drRow As clsDbOPERATORACCESS.clsDrOPERATORACCESS = Nothing

			Try

				Dim strSQL As String
				strSQL = "SELECT [fldOperatorCode], [fldAccessID], " & _
				 "[fldOperatorAccessGranted] " & _
				 "FROM [OPERATORACCESS]"

				' The caller owns the connection: it is neither opened nor closed here. Fill opens
				' a closed connection only for its own run and leaves an already open one open.
				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 5

					Using daData As New SqlDataAdapter(scCommand)

						Using dtTable As New clsDtOPERATORACCESS
							' Every row is read into memory, even though only the first is kept.
							daData.Fill(dtTable)

							' An empty result leaves drRow as Nothing, so callers must check for
							' Nothing; with no ORDER BY, the server decides which row comes first.
							If dtTable.Rows.Count > 0 Then
								drRow = dtTable.Rows(0)
							End If
						End Using

					End Using
				End Using

			Catch excError As System.Threading.ThreadAbortException
				trace.Exception(excError)
				Throw
			Catch excError As Exception
				trace.Exception(excError)

				Throw New ApplicationException( _
				 "clsDbOPERATORACCESS.GetDataRow: Error retrieving data from " & _
				 "table ""OPERATORACCESS"": " & excError.Message, excError)
			End Try

			Return drRow

		End Using
	End Function

	' ------------------------------------------------------------------------------------
	' GetDataRow
	' ------------------------------------------------------------------------------------
	Friend Overloads Shared Function GetDataRow(ByVal scConnection As SqlConnection, _
	 ByVal ParamArray aspParams() As SqlParameter) As clsDbOPERATORACCESS.clsDrOPERATORACCESS
		' Same equality filter as GetDataSet with a ParamArray, run on the caller's connection,
		' returning only the first matching row or Nothing.
		Using trace As New TraceObject
			Dim drRow As clsDbOPERATORACCESS.clsDrOPERATORACCESS = Nothing

			Try

				Dim strSQL As String
				Dim spParameter As SqlParameter

				' Build SELECT query.
				Dim astrWhere As New List(Of String)
				strSQL = "SELECT [fldOperatorCode], [fldAccessID], " & _
				 "[fldOperatorAccessGranted] FROM " & _
				 "[OPERATORACCESS]"
				For Each spParameter In aspParams
					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. " &
						 "Parameter: " & spParameter.ParameterName)
					End If
					' The bracketed column comes from the name with '@' trimmed, so
					' "@fldOperatorCode" filters on [fldOperatorCode].
					astrWhere.Add("[" & spParameter.ParameterName.Trim( _
					 New Char() {"@"c}) & "] = " & spParameter.ParameterName)
				Next
				If astrWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If

				' The command is bound to the caller's connection and is disposed here, while the
				' connection stays with the caller.
				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 5
					scCommand.Parameters.AddRange(aspParams)

					Using daData As New SqlDataAdapter(scCommand)

						Using dtTable As New clsDtOPERATORACCESS
							daData.Fill(dtTable)

							' Further matches beyond the first are dropped, and no ORDER BY fixes
							' which one is kept.
							If dtTable.Rows.Count > 0 Then
								drRow = dtTable.Rows(0)
							End If
						End Using

					End Using
				End Using

			Catch excError As System.Threading.ThreadAbortException
				trace.Exception(excError)
				Throw
			Catch excError As Exception
				trace.Exception(excError)

				Throw New ApplicationException( _
				 "clsDbOPERATORACCESS.GetDataRow: Error retrieving data from " & _
				 "table ""OPERATORACCESS"": " & excError.Message, excError)
			End Try

			Return drRow

		End Using
	End Function

	' ------------------------------------------------------------------------------------
	' GetDataRowLike
	' ------------------------------------------------------------------------------------
	Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, _
	 ByVal ParamArray aspParams() As SqlParameter) _
	 As clsDbOPERATORACCESS.clsDrOPERATORACCESS
		' First row matching the LIKE-or-equals filter on the caller's connection, or Nothing when
		' no row matches.
		Using trace As New TraceObject
			Dim drRow As clsDbOPERATORACCESS.clsDrOPERATORACCESS = Nothing

			Try

				Dim strSQL As String
				Dim spParameter As SqlParameter

				' Build SELECT query.
				Dim astrWhere As New List(Of String)
				strSQL = "SELECT [fldOperatorCode], [fldAccessID], " & _
				 "[fldOperatorAccessGranted] FROM " & _
				 "[OPERATORACCESS]"
				For Each spParameter In aspParams
					If Not spParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. " &
						 "Parameter: " & spParameter.ParameterName)
					End If
					' As in GetDataSetLike, a String value makes the condition LIKE, so a pattern
					' such as "5%" can match several rows, of which only one is returned below.
					If TypeOf spParameter.Value Is String Then
						astrWhere.Add("[" & spParameter.ParameterName.Trim( _
						 New Char() {"@"c}) & "] LIKE " & spParameter.ParameterName)
					Else
						astrWhere.Add("[" & spParameter.ParameterName.Trim( _
						 New Char() {"@"c}) & "] = " & spParameter.ParameterName)
					End If
				Next
				If astrWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 5
					scCommand.Parameters.AddRange(aspParams)

					Using daData As New SqlDataAdapter(scCommand)

						Using dtTable As New clsDtOPERATORACCESS
							daData.Fill(dtTable)

							' When nothing matches, drRow keeps its initial Nothing.
							If dtTable.Rows.Count > 0 Then
								drRow = dtTable.Rows(0)
							End If
						End Using

					End Using
				End Using

			Catch excError As System.Threading.ThreadAbortException
				trace.Exception(excError)
				Throw
			Catch excError As Exception
				trace.Exception(excError)

				Throw New ApplicationException( _
				 "clsDbOPERATORACCESS.GetDataRow: Error retrieving data from " & _
				 "table ""OPERATORACCESS"": " & excError.Message, excError)
			End Try

			' Failures reach the caller with the GetDataRow prefix, the same prefix as the two
			' GetDataRow overloads.
			Return drRow

		End Using
	End Function

#End Region

End Class

' Reads rows of the PosWastageReason table (WastageReasonID, Text, Enabled) into a typed
' DataTable, a typed DataSet or a single typed row. Each method builds one SELECT, opens and
' disposes its own connection from g_strConnectionString, fills a new container with a
' SqlDataAdapter and returns it; only GetDataRow runs on a connection the caller passes in. The
' Sort overloads pass the caller's ORDER BY text through CheckOrderBy before pasting it into the
' SQL. The ParamArray overloads turn each parameter name into a column condition. Every failure is
' logged through a TraceObject and rethrown, wrapped in ApplicationException unless it is a
' ThreadAbortException.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosWastageReason

''' <summary>
''' The ORDER BY text cannot be sent as a SqlParameter, so it is concatenated into the SQL, and this
''' pattern limits it to a comma-separated list of column names, bare or in brackets, each with an
''' optional ASC or DESC in any letter case. For example, "[Text] desc , WastageReasonID" passes,
''' while "Text(1)", "Text;" or an empty string throws because they do not match.
''' </summary>
Private Shared Sub CheckOrderBy(strOrderBy As String)
	' Nothing is rejected before Regex.IsMatch is reached, because IsMatch would throw on a null
	' input. \w+ also admits digits and underscores. The pattern does not check that a name is a
	' real column, so an unknown column only fails later on the server.
	If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, _
		"^\s*(\[\w+\]|\w+)(\s+(ASC|DESC))?(\s*,\s*(\[\w+\]|\w+)(\s+(ASC|DESC))?)*\s*$", _
		RegexOptions.IgnoreCase) Then
		Throw New ApplicationException("Invalid sort order: " & strOrderBy)
	End If
End Sub

''' <summary>
''' Looks up one reason by its key into a typed DataTable. An ID that does not exist gives an empty
''' table, not Nothing and not an error.
''' </summary>
Friend Shared Function GetDataTable(intWastageReasonID As Integer) As clsDtPosWastageReason
	' The TraceObject encloses the Try, so it is still in scope in both Catch blocks and is
	' disposed after every path, including a rethrow.
	Using tc As New TraceObject
	Try
		Dim strSql As String = _
			"SELECT " & _
			"[WastageReasonID], " & _
			"[Text], " & _
			"[Enabled] " & _
			"FROM [PosWastageReason] " & _
			"WHERE [WastageReasonID] = @WastageReasonID"
		' The connection is local to this call and is disposed by Using, so no connection is kept
		' between calls.
		Using cn As New SqlConnection(g_strConnectionString)
			cn.Open()
			Using cm As New SqlCommand(strSql, cn)
				' Gives the query 60 seconds instead of the SqlCommand default of 30 before a
				' timeout exception, which is then wrapped below.
				cm.CommandTimeout = 60
				' The key is sent as a parameter, and AddWithValue infers the SQL int type from
				' the Integer argument.
				cm.Parameters.AddWithValue( _
					"@WastageReasonID", intWastageReasonID)
				Using da As New SqlDataAdapter(cm)
					GetDataTable = New clsDtPosWastageReason()
					' Fill(DataTable) loads the rows straight into the typed table with no source
					' table name, unlike the DataSet methods further down.
					da.Fill(GetDataTable)
				End Using
			End Using
			' The explicit Close runs only on success; on an exception, disposal at End Using
			' closes the connection anyway.
			cn.Close()
		End Using
	Catch threadEx As System.Threading.ThreadAbortException
		tc.Exception(threadEx)
		Throw
	Catch ex As Exception
		tc.Exception(ex)
		' The original exception is kept as InnerException, and its message is appended after the
		' label and the table name.
		Throw _
			New ApplicationException( _
				"clsDbPosWastageReason.GetDataTable: " & _
				"Error retrieving data from table ""PosWastageReason"": " & _
				ex.Message, _
				ex)
	End Try
	End Using
End Function

''' <summary>
''' Same key lookup as GetDataTable, with the validated ORDER BY appended. Because the filter is on
''' the key, the ordering only matters if several rows share the ID.
''' </summary>
Friend Shared Function GetDataTableSort(strOrderBy As String, intWastageReasonID As Integer) As clsDtPosWastageReason
	Using tc As New TraceObject
	Try
		' Validation runs inside the Try, so a rejected sort string reaches the general Catch and
		' comes back wrapped in a second ApplicationException.
		CheckOrderBy(strOrderBy)
		' The trailing space after @WastageReasonID keeps the appended "ORDER BY" from fusing with
		' the parameter name.
		Dim strSql As String = _
			"SELECT " & _
			"[WastageReasonID], " & _
			"[Text], " & _
			"[Enabled] " & _
			"FROM [PosWastageReason] " & _
			"WHERE [WastageReasonID] = @WastageReasonID " & _
			"ORDER BY " & strOrderBy
		Using cn As New SqlConnection(g_strConnectionString)
			cn.Open()
			Using cm As New SqlCommand(strSql, cn)
				cm.CommandTimeout = 60
				cm.Parameters.AddWithValue( _
					"@WastageReasonID", intWastageReasonID)
				Using da As New SqlDataAdapter(cm)
					GetDataTableSort = New clsDtPosWastageReason()
					da.Fill(GetDataTableSort)
				End Using
			End Using
			cn.Close()
		End Using
	Catch threadEx As System.Threading.ThreadAbortException
		tc.Exception(threadEx)
		Throw
	Catch ex As Exception
		tc.Exception(ex)
		Throw _
			New ApplicationException( _
				"clsDbPosWastageReason.GetDataTable: " & _
				"Error retrieving data from table ""PosWastageReason"": " & _
				ex.Message, _
				ex)
	End Try
	End Using
End Function

''' <summary>
''' Returns every row of the table, unfiltered and unordered, in a new typed DataSet.
''' </summary>
Friend Shared Function GetDataSet() As clsDsPosWastageReason
	Using tc As New TraceObject
	Try
		Dim strSql As String = _
			"SELECT " & _
			"[WastageReasonID], " & _
			"[Text], " & _
			"[Enabled] " & _
			"FROM [PosWastageReason]"
		Using cn As New SqlConnection(g_strConnectionString)
			cn.Open()
			Using cm As New SqlCommand(strSql, cn)
				cm.CommandTimeout = 60
				Using da As New SqlDataAdapter(cm)
					GetDataSet = New clsDsPosWastageReason()
					' The source table name makes Fill put the rows in the DataSet table named
					' PosWastageReason instead of a default-named table.
					da.Fill(GetDataSet, "PosWastageReason")
				End Using
			End Using
			cn.Close()
		End Using
	Catch threadEx As System.Threading.ThreadAbortException
		tc.Exception(threadEx)
		Throw
	Catch ex As Exception
		tc.Exception(ex)
		Throw _
			New ApplicationException( _
				"clsDbPosWastageReason.GetDataSet: " & _
				"Error retrieving data from table ""PosWastageReason"": " & _
				ex.Message, _
				ex)
	End Try
	End Using
End Function

''' <summary>
''' Every row, ordered by the validated sort string.
''' </summary>
Friend Shared Function GetDataSetSort(strOrderBy As String) As clsDsPosWastageReason
	Using tc As New TraceObject
	Try
		CheckOrderBy(strOrderBy)
		' The FROM literal has no trailing space, so the ORDER BY literal has to start with one.
		Dim strSql As String = _
			"SELECT " & _
			"[WastageReasonID], " & _
			"[Text], " & _
			"[Enabled] " & _
			"FROM [PosWastageReason]" & _
			" ORDER BY " & strOrderBy
		Using cn As New SqlConnection(g_strConnectionString)
			cn.Open()
			Using cm As New SqlCommand(strSql, cn)
				cm.CommandTimeout = 60
				Using da As New SqlDataAdapter(cm)
					GetDataSetSort = New clsDsPosWastageReason()
					da.Fill(GetDataSetSort, "PosWastageReason")
				End Using
			End Using
			cn.Close()
		End Using
	Catch threadEx As System.Threading.ThreadAbortException
		tc.Exception(threadEx)
		Throw
	Catch ex As Exception
		tc.Exception(ex)
		Throw _
			New ApplicationException( _
				"clsDbPosWastageReason.GetDataSet: " & _
				"Error retrieving data from table ""PosWastageReason"": " & _
				ex.Message, _
				ex)
	End Try
	End Using
End Function

Friend Shared Function GetDataSet(ParamArray aspParams() As SqlParameter) As clsDsPosWastageReason
	Using tc As New TraceObject
	Try
		Dim lstWhereClause As New List(Of String)
		Dim strSql As String = _
			"SELECT " & _
			"[WastageReasonID], " & _
			"[Text], " & _
			"[Enabled] " & _
			"FROM [PosWastageReason]"
		For Each p As SqlParameter In aspParams
			' A name without the leading @ would produce SQL with no matching parameter, so it is
			' rejected here. The throw is inside the Try and is wrapped again by the general
			' Catch.
			If Not p.ParameterName.StartsWith("@") Then
				Throw New _
					ApplicationException( _
						"Parameter name missing leading '@'. " & _
						"Parameter: " & p.ParameterName)
			End If
			' The column name comes from the parameter name with the @ trimmed from both ends, so
			' callers must name each parameter after an existing column. "@Text" becomes "[Text] =
			' @Text".
			lstWhereClause.Add( _
				"[" & p.ParameterName.Trim("@"c) & "] = " & _
				p.ParameterName)
		Next
		' Join is the Visual Basic Strings.Join. Two parameters @Text and @Enabled give " WHERE
		' [Text] = @Text AND [Enabled] = @Enabled".
		If lstWhereClause.Count > 0 Then strSql += " WHERE " & Join(lstWhereClause.ToArray(), " AND ")
		Using cn As New SqlConnection(g_strConnectionString)
			cn.Open()
			Using cm As New SqlCommand(strSql, cn)
				cm.CommandTimeout = 60
				' The caller's own SqlParameter objects, with their values and types, are attached
				' to this command, so values always travel as parameters and never as SQL text.
				cm.Parameters.AddRange(aspParams)
				Using da As New SqlDataAdapter(cm)
					GetDataSet = New clsDsPosWastageReason()
					da.Fill(GetDataSet, "PosWastageReason")
				End Using
			End Using
			cn.Close()
		End Using
	Catch threadEx As System.Threading.ThreadAbortException
		tc.Exception(threadEx)
		Throw
	Catch ex As Exception
		tc.Exception(ex)
		Throw _
			New ApplicationException( _
				"clsDbPosWastageReason.GetDataSet: " & _
				"Error retrieving data from table ""PosWastageReason"": " & _
				ex.Message, _
				ex)
	End Try
	End Using
End Function

''' <summary>
''' Same as the equality filter above, plus a validated ORDER BY appended after any WHERE clause.
''' </summary>
Friend Shared Function GetDataSetSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsPosWastageReason
	Using tc As New TraceObject
	Try
		' The sort string is checked before any SQL is built, so a bad sort throws even if the
		' parameters are valid.
		CheckOrderBy(strOrderBy)
		Dim lstWhereClause As New List(Of String)
		Dim strSql As String = _
			"SELECT " & _
			"[WastageReasonID], " & _
			"[Text], " & _
			"[Enabled] " & _
			"FROM [PosWastageReason]"
		For Each p As SqlParameter In aspParams
			If Not p.ParameterName.StartsWith("@") Then
				Throw New _
					ApplicationException( _
						"Parameter name missing leading '@'. " & _
						"Parameter: " & p.ParameterName)
			End If
			lstWhereClause.Add( _
				"[" & p.ParameterName.Trim("@"c) & "] = " & _
				p.ParameterName)
		Next
		If lstWhereClause.Count > 0 Then strSql += " WHERE " & Join(lstWhereClause.ToArray(), " AND ")
		' Added after the optional WHERE, so the ORDER BY is always last whether or not filters
		' were supplied.
		strSql += " ORDER BY " & strOrderBy
		Using cn As New SqlConnection(g_strConnectionString)
			cn.Open()
			Using cm As New SqlCommand(strSql, cn)
				cm.CommandTimeout = 60
				cm.Parameters.AddRange(aspParams)
				Using da As New SqlDataAdapter(cm)
					GetDataSetSort = New clsDsPosWastageReason()
					da.Fill(GetDataSetSort, "PosWastageReason")
				End Using
			End Using
			cn.Close()
		End Using
	Catch threadEx As System.Threading.ThreadAbortException
		tc.Exception(threadEx)
		Throw
	Catch ex As Exception
		tc.Exception(ex)
		Throw _
			New ApplicationException( _
				"clsDbPosWastageReason.GetDataSet: " & _
				"Error retrieving data from table ""PosWastageReason"": " & _
				ex.Message, _
				ex)
	End Try
	End Using
End Function

Friend Shared Function GetDataSetLike(ParamArray aspParams() As SqlParameter) As clsDsPosWastageReason
	Using tc As New TraceObject
	Try
		Dim lstWhereClause As New List(Of String)
		Dim strSql As String = _
			"SELECT " & _
			"[WastageReasonID], " & _
			"[Text], " & _
			"[Enabled] " & _
			"FROM [PosWastageReason]"
		For Each p As SqlParameter In aspParams
			If Not p.ParameterName.StartsWith("@") Then
				Throw New _
					ApplicationException( _
						"Parameter name missing leading '@'. " & _
						"Parameter: " & p.ParameterName)
			End If
			' The choice depends only on the runtime type of Value, not on the parameter's
			' SqlDbType. Nothing, DBNull and numbers all fall to equality, and under the default
			' ANSI_NULLS setting "= NULL" matches no row.
			If TypeOf p.Value Is String Then
				lstWhereClause.Add( _
					"[" & p.ParameterName.Trim("@"c) & "] LIKE " & _
					p.ParameterName)
			Else
				lstWhereClause.Add( _
					"[" & p.ParameterName.Trim("@"c) & "] = " & _
					p.ParameterName)
			End If
		Next
		If lstWhereClause.Count > 0 Then strSql += " WHERE " & Join(lstWhereClause.ToArray(), " AND ")
		Using cn As New SqlConnection(g_strConnectionString)
			cn.Open()
			Using cm As New SqlCommand(strSql, cn)
				cm.CommandTimeout = 60
				cm.Parameters.AddRange(aspParams)
				Using da As New SqlDataAdapter(cm)
					GetDataSetLike = New clsDsPosWastageReason()
					da.Fill(GetDataSetLike, "PosWastageReason")
				End Using
			End Using
			cn.Close()
		End Using
	Catch threadEx As System.Threading.ThreadAbortException
		tc.Exception(threadEx)
		Throw
	Catch ex As Exception
		tc.Exception(ex)
		Throw _
			New ApplicationException( _
				"clsDbPosWastageReason.GetDataSet: " & _
				"Error retrieving data from table ""PosWastageReason"": " & _
				ex.Message, _
				ex)
	End Try
	End Using
End Function

''' <summary>
''' The LIKE-style filter of GetDataSetLike combined with a validated ORDER BY.
''' </summary>
Friend Shared Function GetDataSetLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsPosWastageReason
	Using tc As New TraceObject
	Try
		CheckOrderBy(strOrderBy)
		Dim lstWhereClause As New List(Of String)
		Dim strSql As String = _
			"SELECT " & _
			"[WastageReasonID], " & _
			"[Text], " & _
			"[Enabled] " & _
			"FROM [PosWastageReason]"
		For Each p As SqlParameter In aspParams
			If Not p.ParameterName.StartsWith("@") Then
				Throw New _
					ApplicationException( _
						"Parameter name missing leading '@'. " & _
						"Parameter: " & p.ParameterName)
			End If
			If TypeOf p.Value Is String Then
				lstWhereClause.Add( _
					"[" & p.ParameterName.Trim("@"c) & "] LIKE " & _
					p.ParameterName)
			Else
				lstWhereClause.Add( _
					"[" & p.ParameterName.Trim("@"c) & "] = " & _
					p.ParameterName)
			End If
		Next
		If lstWhereClause.Count > 0 Then strSql += " WHERE " & Join(lstWhereClause.ToArray(), " AND ")
		' Appended after the optional WHERE, the same way as in GetDataSetSort with parameters.
		strSql += " ORDER BY " & strOrderBy
		Using cn As New SqlConnection(g_strConnectionString)
			cn.Open()
			Using cm As New SqlCommand(strSql, cn)
				cm.CommandTimeout = 60
				cm.Parameters.AddRange(aspParams)
				Using da As New SqlDataAdapter(cm)
					GetDataSetLikeSort = New clsDsPosWastageReason()
					da.Fill(GetDataSetLikeSort, "PosWastageReason")
				End Using
			End Using
			cn.Close()
		End Using
	Catch threadEx As System.Threading.ThreadAbortException
		tc.Exception(threadEx)
		Throw
	Catch ex As Exception
		tc.Exception(ex)
		Throw _
			New ApplicationException( _
				"clsDbPosWastageReason.GetDataSet: " & _
				"Error retrieving data from table ""PosWastageReason"": " & _
				ex.Message, _
				ex)
	End Try
	End Using
End Function

''' <summary>
''' Key lookup that returns a DataSet instead of a DataTable. A missing ID leaves the
''' PosWastageReason table empty.
''' </summary>
Friend Shared Function GetDataSet(intWastageReasonID As Integer) As clsDsPosWastageReason
	Using tc As New TraceObject
	Try
		Dim strSql As String = _
			"SELECT " & _
			"[WastageReasonID], " & _
			"[Text], " & _
			"[Enabled] " & _
			"FROM [PosWastageReason] " & _
			"WHERE [WastageReasonID] = @WastageReasonID"
		Using cn As New SqlConnection(g_strConnectionString)
			cn.Open()
			Using cm As New SqlCommand(strSql, cn)
				cm.CommandTimeout = 60
				cm.Parameters.AddWithValue( _
					"@WastageReasonID", intWastageReasonID)
				Using da As New SqlDataAdapter(cm)
					GetDataSet = New clsDsPosWastageReason()
					da.Fill(GetDataSet, "PosWastageReason")
				End Using
			End Using
			cn.Close()
		End Using
	Catch threadEx As System.Threading.ThreadAbortException
		tc.Exception(threadEx)
		Throw
	Catch ex As Exception
		tc.Exception(ex)
		Throw _
			New ApplicationException( _
				"clsDbPosWastageReason.GetDataSet: " & _
				"Error retrieving data from table ""PosWastageReason"": " & _
				ex.Message, _
				ex)
	End Try
	End Using
End Function

''' <summary>
''' Key lookup into a DataSet with the validated ORDER BY appended after the WHERE clause.
''' </summary>
Friend Shared Function GetDataSetSort(strOrderBy As String, intWastageReasonID As Integer) As clsDsPosWastageReason
	Using tc As New TraceObject
	Try
		CheckOrderBy(strOrderBy)
		Dim strSql As String = _
			"SELECT " & _
			"[WastageReasonID], " & _
			"[Text], " & _
			"[Enabled] " & _
			"FROM [PosWastageReason] " & _
			"WHERE [WastageReasonID] = @WastageReasonID " & _
			"ORDER BY " & strOrderBy
		Using cn As New SqlConnection(g_strConnectionString)
			cn.Open()
			Using cm As New SqlCommand(strSql, cn)
				cm.CommandTimeout = 60
				cm.Parameters.AddWithValue( _
					"@WastageReasonID", intWastageReasonID)
				Using da As New SqlDataAdapter(cm)
					GetDataSetSort = New clsDsPosWastageReason()
					da.Fill(GetDataSetSort, "PosWastageReason")
				End Using
			End Using
			cn.Close()
		End Using
	Catch threadEx As System.Threading.ThreadAbortException
		tc.Exception(threadEx)
		Throw
	Catch ex As Exception
		tc.Exception(ex)
		Throw _
			New ApplicationException( _
				"clsDbPosWastageReason.GetDataSet: " & _
				"Error retrieving data from table ""PosWastageReason"": " & _
				ex.Message, _
				ex)
	End Try
	End Using
End Function

''' <summary>
''' Runs the same key query as GetDataSet(Integer). Callers get a DataSet whose PosWastageReason
''' table has zero or more rows, not a single row object.
''' </summary>
Friend Shared Function GetRecord(intWastageReasonID As Integer) As clsDsPosWastageReason
	Using tc As New TraceObject
	Try
		Dim strSql As String = _
			"SELECT " & _
			"[WastageReasonID], " & _
			"[Text], " & _
			"[Enabled] " & _
			"FROM [PosWastageReason] " & _
			"WHERE [WastageReasonID] = @WastageReasonID"
		Using cn As New SqlConnection(g_strConnectionString)
			cn.Open()
			Using cm As New SqlCommand(strSql, cn)
				cm.CommandTimeout = 60
				cm.Parameters.AddWithValue( _
					"@WastageReasonID", intWastageReasonID)
				Using da As New SqlDataAdapter(cm)
					GetRecord = New clsDsPosWastageReason()
					da.Fill(GetRecord, "PosWastageReason")
				End Using
			End Using
			cn.Close()
		End Using
	Catch threadEx As System.Threading.ThreadAbortException
		tc.Exception(threadEx)
		Throw
	Catch ex As Exception
		tc.Exception(ex)
		Throw _
			New ApplicationException( _
				"clsDbPosWastageReason.GetRecord: " & _
				"Error retrieving data from table ""PosWastageReason"": " & _
				ex.Message, _
				ex)
	End Try
	End Using
End Function

''' <summary>
''' Equality filter built from parameter names, exactly as in GetDataSet with parameters; an empty
''' array returns the whole table.
''' </summary>
Friend Shared Function GetRecord(ParamArray aspParams() As SqlParameter) As clsDsPosWastageReason
	Using tc As New TraceObject
	Try
		Dim lstWhereClause As New List(Of String)
		Dim strSql As String = _
				"SELECT " & _
			"[WastageReasonID], " & _
			"[Text], " & _
			"[Enabled] " & _
			"FROM [PosWastageReason]"
		For Each p As SqlParameter In aspParams
			If Not p.ParameterName.StartsWith("@") Then
				Throw New _
					ApplicationException( _
						"Parameter name missing leading '@'. " & _
						"Parameter: " & p.ParameterName)
			End If
			lstWhereClause.Add( _
				"[" & p.ParameterName.Trim("@"c) & "] = " & _
				p.ParameterName)
		Next
		If lstWhereClause.Count > 0 Then strSql += " WHERE " & Join(lstWhereClause.ToArray(), " AND ")
		Using cn As New SqlConnection(g_strConnectionString)
			cn.Open()
			Using cm As New SqlCommand(strSql, cn)
				cm.CommandTimeout = 60
				cm.Parameters.AddRange(aspParams)
				Using da As New SqlDataAdapter(cm)
					GetRecord = New clsDsPosWastageReason()
					da.Fill(GetRecord, "PosWastageReason")
				End Using
			End Using
			cn.Close()
		End Using
	Catch threadEx As System.Threading.ThreadAbortException
		tc.Exception(threadEx)
		Throw
	Catch ex As Exception
		tc.Exception(ex)
		Throw _
			New ApplicationException( _
				"clsDbPosWastageReason.GetRecord: " & _
				"Error retrieving data from table ""PosWastageReason"": " & _
				ex.Message, _
				ex)
	End Try
	End Using
End Function

''' <summary>
''' LIKE for String values and equality otherwise, as in GetDataSetLike, returned under the
''' GetRecord error label.
''' </summary>
Friend Shared Function GetRecordLike(ParamArray aspParams() As SqlParameter) As clsDsPosWastageReason
	Using tc As New TraceObject
	Try
		Dim lstWhereClause As New List(Of String)
		Dim strSql As String = _
				"SELECT " & _
			"[WastageReasonID], " & _
			"[Text], " & _
			"[Enabled] " & _
			"FROM [PosWastageReason]"
		For Each p As SqlParameter In aspParams
			If Not p.ParameterName.StartsWith("@") Then
				Throw New _
					ApplicationException( _
						"Parameter name missing leading '@'. " & _
						"Parameter: " & p.ParameterName)
			End If
			If TypeOf p.Value Is String Then
				lstWhereClause.Add( _
					"[" & p.ParameterName.Trim("@"c) & "] LIKE " & _
					p.ParameterName)
			Else
				lstWhereClause.Add( _
					"[" & p.ParameterName.Trim("@"c) & "] = " & _
					p.ParameterName)
			End If
		Next
		If lstWhereClause.Count > 0 Then strSql += " WHERE " & Join(lstWhereClause.ToArray(), " AND ")
		Using cn As New SqlConnection(g_strConnectionString)
			cn.Open()
			Using cm As New SqlCommand(strSql, cn)
				cm.CommandTimeout = 60
				cm.Parameters.AddRange(aspParams)
				Using da As New SqlDataAdapter(cm)
					GetRecordLike = New clsDsPosWastageReason()
					da.Fill(GetRecordLike, "PosWastageReason")
				End Using
			End Using
			cn.Close()
		End Using
	Catch threadEx As System.Threading.ThreadAbortException
		tc.Exception(threadEx)
		Throw
	Catch ex As Exception
		tc.Exception(ex)
		Throw _
			New ApplicationException( _
				"clsDbPosWastageReason.GetRecord: " & _
				"Error retrieving data from table ""PosWastageReason"": " & _
				ex.Message, _
				ex)
	End Try
	End Using
End Function

''' <summary>
''' Returns the first row of the unfiltered table, or Nothing when the table is empty. It runs on
''' the caller's connection and never opens, closes or disposes it. If that connection is closed,
''' SqlDataAdapter.Fill opens it for the fill and closes it again.
''' </summary>
Friend Shared Function GetDataRow(scConnection As SqlConnection) As clsDrPosWastageReason
	Using tc As New TraceObject
	Dim drReturn As clsDrPosWastageReason = Nothing
	Try
		Dim strSql As String = _
			"SELECT " & _
			"[WastageReasonID], " & _
			"[Text], " & _
			"[Enabled] " & _
			"FROM [PosWastageReason]"
		' There is no ORDER BY, so the row returned is whichever one the server sends first.
		Using cm As New SqlCommand(strSql, scConnection)
			cm.CommandTimeout = 60
			Using da As New SqlDataAdapter(cm)
				Using dt As New clsDtPosWastageReason()
					da.Fill(dt)
					' Rows after the first are loaded and then discarded along with the table.
					If dt.Rows.Count > 0 Then drReturn = _
						CType(dt.Rows(0), clsDrPosWastageReason)
				End Using
			End Using
		End Using
	Catch threadEx As System.Threading.ThreadAbortException
		tc.Exception(threadEx)
		Throw
	Catch ex As Exception
		tc.Exception(ex)
		Throw _
			New ApplicationException( _
				"clsDbPosWastageReason.GetDataRow: " & _
				"Error retrieving data from table ""PosWastageReason"": " & _
				ex.Message, _
				ex)
	End Try
	' Assigned outside the Try, so this line is reached only on success, and drReturn is still
	' Nothing when no row was read.
	GetDataRow = drReturn
	End Using
End Function

End Class

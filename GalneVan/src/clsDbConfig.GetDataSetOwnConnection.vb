Imports System.Data.SqlClient
Imports System.Text.RegularExpressions


Partial Public NotInheritable Class clsDbConfig

	'
	' Static methods
	'

	Friend Shared Function GetDataSet(ParamArray aspParams() As SqlParameter) As clsDsConfig
		' Returns every Config row whose columns equal all the given parameter values, combined
		' with AND. With no parameters there is no WHERE clause, so the whole table is returned.
		Using tcTrace As New modPerformance.TraceObject

			Try
				' Build SQL string
				Dim asWhere As New List(Of String)
				Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"
				For Each spParam As SqlParameter In aspParams
					' This check runs inside the Try, so the exception it throws is caught by the
					' general Catch below and wrapped a second time.
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' The parameter name, with '@' trimmed from both ends, becomes a bracketed
					' column name, so it must match a real Config column. For example,
					' @fldConfigKey gives "[fldConfigKey] = @fldConfigKey", and the value stays
					' bound.
					asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next spParam
				If asWhere.Count > 0 Then
					' Two parameters, @fldConfigKey and @fldConfigValue, produce "WHERE
					' [fldConfigKey] = @fldConfigKey AND [fldConfigValue] = @fldConfigValue".
					strSQL &= " WHERE " & Join(asWhere.ToArray, " AND ")
				End If

				' Fill Data Table
				Using scConnection As New SqlConnection(g_strConnectionString)
					' This method owns the connection, and the Using block disposes it even when
					' Fill throws.
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						' Sixty seconds, double the SqlCommand default of 30.
						scCommand.CommandTimeout = 60
						' The placeholders written into strSQL come from these same parameter
						' objects, so every placeholder has a matching bound value.
						scCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							GetDataSet = New clsDsConfig
							' Results go into the dataset's table named "Config". When nothing
							' matches, the table is simply empty and the method still returns the
							' dataset.
							sdaAdapter.Fill(GetDataSet, "Config")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch tex As Threading.ThreadAbortException
				tcTrace.Exception(tex)
				' A bare Throw re-raises the abort unchanged instead of wrapping it like other
				' errors.
				Throw

			Catch ex As Exception
				tcTrace.Exception(ex)
				' The original exception is kept as InnerException, and its message is appended
				' after the method label.
				Throw New ApplicationException("clsDbConfig.GetDataSet: Error retrieving data from table ""Config"": " & ex.Message, ex)

			End Try
		End Using
	End Function
	''' <summary>
	''' Same filter as GetDataSet, plus an ORDER BY built from strOrderBy. Nothing or an empty
	''' string leaves the order to the server.
	''' </summary>
	Friend Shared Function GetDataSetSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsConfig
		Using tcTrace As New modPerformance.TraceObject

			Try
				' Build SQL string
				Dim asWhere As New List(Of String)
				Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next spParam
				If asWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(asWhere.ToArray, " AND ")
				End If
				' The sort text is concatenated into the SQL rather than bound as a parameter, so
				' it must pass validation first. A rejected clause surfaces as the wrapped
				' ApplicationException from the Catch below.
				CheckConfigOrderBy(strOrderBy)
				' SQL Server accepts "(SELECT NULL)" as an ORDER BY expression that imposes no
				' particular order, so the statement keeps the same shape whether or not a sort
				' was requested.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Fill Data Table
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							GetDataSetSort = New clsDsConfig
							sdaAdapter.Fill(GetDataSetSort, "Config")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch tex As Threading.ThreadAbortException
				tcTrace.Exception(tex)
				Throw

			Catch ex As Exception
				tcTrace.Exception(ex)
				Throw New ApplicationException("clsDbConfig.GetDataSet: Error retrieving data from table ""Config"": " & ex.Message, ex)

			End Try
		End Using
	End Function

	''' <summary>
	''' Like GetDataSet, but string-valued parameters are matched with LIKE, so callers supply their
	''' own wildcards.
	''' </summary>
	Friend Shared Function GetDataSetLike(ParamArray aspParams() As SqlParameter) As clsDsConfig
		Using tcTrace As New modPerformance.TraceObject

			Try
				' Build SQL string
				Dim asWhere As New List(Of String)
				Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' Only a String value switches to LIKE. For example, @fldConfigKey = "Mail%"
					' matches every key starting with "Mail". Numbers, dates and a Nothing value
					' fall through to the "=" branch.
					If TypeOf spParam.Value Is String Then
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next spParam
				If asWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(asWhere.ToArray, " AND ")
				End If

				' Fill Data Table
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							GetDataSetLike = New clsDsConfig
							sdaAdapter.Fill(GetDataSetLike, "Config")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch tex As Threading.ThreadAbortException
				tcTrace.Exception(tex)
				Throw

			Catch ex As Exception
				tcTrace.Exception(ex)
				Throw New ApplicationException("clsDbConfig.GetDataSet: Error retrieving data from table ""Config"": " & ex.Message, ex)

			End Try
		End Using
	End Function
	''' <summary>
	''' Combines the LIKE filtering of GetDataSetLike with the validated sort of GetDataSetSort.
	''' </summary>
	Friend Shared Function GetDataSetLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsConfig
		Using tcTrace As New modPerformance.TraceObject

			Try
				' Build SQL string
				Dim asWhere As New List(Of String)
				Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf spParam.Value Is String Then
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next spParam
				If asWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(asWhere.ToArray, " AND ")
				End If
				' Validation happens after the WHERE clause is built but before anything reaches
				' the server.
				CheckConfigOrderBy(strOrderBy)
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Fill Data Table
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							GetDataSetLikeSort = New clsDsConfig
							sdaAdapter.Fill(GetDataSetLikeSort, "Config")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch tex As Threading.ThreadAbortException
				tcTrace.Exception(tex)
				Throw

			Catch ex As Exception
				tcTrace.Exception(ex)
				Throw New ApplicationException("clsDbConfig.GetDataSet: Error retrieving data from table ""Config"": " & ex.Message, ex)

			End Try
		End Using
	End Function


	''' <summary>
	''' Filters on a single key value. Any number of rows, including none, can come back in the
	''' dataset.
	''' </summary>
	Friend Shared Function GetDataSet(strfldConfigKey As String) As clsDsConfig
		Using tcTrace As New modPerformance.TraceObject

			Try
				Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config] WHERE [fldConfigKey] = @fldConfigKey"

				' Fill Data Table
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						' AddWithValue infers the parameter type from the String argument.
						scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							GetDataSet = New clsDsConfig
							sdaAdapter.Fill(GetDataSet, "Config")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch tex As Threading.ThreadAbortException
				tcTrace.Exception(tex)
				Throw

			Catch ex As Exception
				tcTrace.Exception(ex)
				Throw New ApplicationException("clsDbConfig.GetDataSet: Error retrieving data from table ""Config"": " & ex.Message, ex)

			End Try
		End Using
	End Function
	''' <summary>
	''' Single-key version of GetDataSetSort; the sort text is validated before the SQL string is
	''' assembled.
	''' </summary>
	Friend Shared Function GetDataSetSort(strOrderBy As String, strfldConfigKey As String) As clsDsConfig
		Using tcTrace As New modPerformance.TraceObject

			Try
				CheckConfigOrderBy(strOrderBy)
				Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config] WHERE [fldConfigKey] = @fldConfigKey ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Fill Data Table
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							GetDataSetSort = New clsDsConfig
							sdaAdapter.Fill(GetDataSetSort, "Config")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch tex As Threading.ThreadAbortException
				tcTrace.Exception(tex)
				Throw

			Catch ex As Exception
				tcTrace.Exception(ex)
				Throw New ApplicationException("clsDbConfig.GetDataSet: Error retrieving data from table ""Config"": " & ex.Message, ex)

			End Try
		End Using
	End Function

	''' <summary>
	''' Runs the same query as GetDataSet(strfldConfigKey) and also returns a whole dataset, not one
	''' row. Only the error label differs.
	''' </summary>
	Friend Shared Function GetRecord(strfldConfigKey As String) As clsDsConfig
		Using tcTrace As New modPerformance.TraceObject

			Try
				Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config] WHERE [fldConfigKey] = @fldConfigKey"

				' Fill Data Table
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							GetRecord = New clsDsConfig
							sdaAdapter.Fill(GetRecord, "Config")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch tex As Threading.ThreadAbortException
				tcTrace.Exception(tex)
				Throw

			Catch ex As Exception
				tcTrace.Exception(ex)
				Throw New ApplicationException("clsDbConfig.GetRecord: Error retrieving data from table ""Config"": " & ex.Message, ex)

			End Try
		End Using
	End Function
	''' <summary>
	''' Same as GetDataSet(ParamArray), with every parameter compared by equality; only the error
	''' label differs.
	''' </summary>
	Friend Shared Function GetRecord(ParamArray aspParams() As SqlParameter) As clsDsConfig
		Using tcTrace As New modPerformance.TraceObject

			Try

				' Build SQL string
				Dim asWhere As New List(Of String)
				Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next spParam
				If asWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(asWhere.ToArray, " AND ")
				End If

				' Fill Data Table
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							GetRecord = New clsDsConfig
							sdaAdapter.Fill(GetRecord, "Config")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch tex As Threading.ThreadAbortException
				tcTrace.Exception(tex)
				Throw

			Catch ex As Exception
				tcTrace.Exception(ex)
				Throw New ApplicationException("clsDbConfig.GetRecord: Error retrieving data from table ""Config"": " & ex.Message, ex)

			End Try
		End Using
	End Function

	''' <summary>
	''' Same as GetDataSetLike: String values use LIKE, everything else uses "=".
	''' </summary>
	Friend Shared Function GetRecordLike(ParamArray aspParams() As SqlParameter) As clsDsConfig
		Using tcTrace As New modPerformance.TraceObject

			Try
				' Build SQL string
				Dim asWhere As New List(Of String)
				Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf spParam.Value Is String Then
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next spParam
				If asWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(asWhere.ToArray, " AND ")
				End If

				' Fill Data Table
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							GetRecordLike = New clsDsConfig
							sdaAdapter.Fill(GetRecordLike, "Config")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch tex As Threading.ThreadAbortException
				tcTrace.Exception(tex)
				Throw

			Catch ex As Exception
				tcTrace.Exception(ex)
				Throw New ApplicationException("clsDbConfig.GetRecord: Error retrieving data from table ""Config"": " & ex.Message, ex)

			End Try
		End Using
	End Function


	''' <summary>
	''' Runs on the caller's connection with no filter and returns only the first row in whatever
	''' order the server sends. Returns Nothing when the table is empty.
	''' </summary>
	Friend Shared Function GetDataRow(scConnection As SqlConnection) As clsDrConfig
		Using tcTrace As New modPerformance.TraceObject

			' Pre-set so that an empty result returns Nothing rather than a row.
			GetDataRow = Nothing
			Try

				Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"
				' The connection is neither opened nor closed here. SqlDataAdapter.Fill opens a
				' closed connection for the read and closes it again, and leaves an already open
				' one open.
				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Using dtTemp As New clsDtConfig
							sdaAdapter.Fill(dtTemp)
							If dtTemp.Rows.Count > 0 Then
								' Only the first row is kept, and any further rows are discarded.
								' The cast requires the table to hold clsDrConfig rows; otherwise
								' the InvalidCastException is wrapped below.
								GetDataRow = CType(dtTemp.Rows(0), clsDrConfig)
							End If
						End Using
					End Using
				End Using

			Catch tex As Threading.ThreadAbortException
				tcTrace.Exception(tex)
				Throw

			Catch ex As Exception
				tcTrace.Exception(ex)
				Throw New ApplicationException("clsDbConfig.GetDataRow: Error retrieving data from table ""Config"": " & ex.Message, ex)

			End Try
		End Using
	End Function

	''' <summary>
	''' Equality-filtered version of GetDataRow on the caller's connection. It yields the first
	''' matching row, or Nothing when no row matches.
	''' </summary>
	Friend Shared Function GetDataRow(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDrConfig
		Using tcTrace As New modPerformance.TraceObject

			GetDataRow = Nothing
			Try

				' Build SQL string
				Dim asWhere As New List(Of String)
				Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next spParam
				If asWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(asWhere.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					' The parameter objects are attached to this command's collection for the
					' duration of the call.
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Using dtTemp As New clsDtConfig
							sdaAdapter.Fill(dtTemp)
							If dtTemp.Rows.Count > 0 Then
								GetDataRow = CType(dtTemp.Rows(0), clsDrConfig)
							End If
						End Using
					End Using
				End Using

			Catch tex As Threading.ThreadAbortException
				tcTrace.Exception(tex)
				Throw

			Catch ex As Exception
				tcTrace.Exception(ex)
				Throw New ApplicationException("clsDbConfig.GetDataRow: Error retrieving data from table ""Config"": " & ex.Message, ex)

			End Try
		End Using
	End Function

	''' <summary>
	''' LIKE version of GetDataRow: String values use LIKE and the first match is returned. With
	''' several matches, which one comes first depends on the server's order.
	''' </summary>
	Friend Shared Function GetDataRowLike(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDrConfig
		Using tcTrace As New modPerformance.TraceObject

			GetDataRowLike = Nothing
			Try

				' Build SQL string
				Dim asWhere As New List(Of String)
				Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf spParam.Value Is String Then
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						asWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next spParam
				If asWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(asWhere.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Using dtTemp As New clsDtConfig
							sdaAdapter.Fill(dtTemp)
							If dtTemp.Rows.Count > 0 Then
								' Returns Nothing when dtTemp is empty, because of the assignment
								' made before the Try.
								GetDataRowLike = CType(dtTemp.Rows(0), clsDrConfig)
							End If
						End Using
					End Using
				End Using

			Catch tex As Threading.ThreadAbortException
				tcTrace.Exception(tex)
				Throw

			Catch ex As Exception
				tcTrace.Exception(ex)
				Throw New ApplicationException("clsDbConfig.GetDataRow: Error retrieving data from table ""Config"": " & ex.Message, ex)

			End Try
		End Using
	End Function

	''' <summary>
	''' Key lookup on the caller's connection, returning the first row whose fldConfigKey equals the
	''' argument, or Nothing.
	''' </summary>
	Friend Shared Function GetDataRow(scConnection As SqlConnection, strfldConfigKey As String) As clsDrConfig
		Using tcTrace As New modPerformance.TraceObject

			GetDataRow = Nothing
			Try

				Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config] WHERE [fldConfigKey] = @fldConfigKey"
				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@fldConfigKey", strfldConfigKey)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Using dtTemp As New clsDtConfig
							sdaAdapter.Fill(dtTemp)
							If dtTemp.Rows.Count > 0 Then
								GetDataRow = CType(dtTemp.Rows(0), clsDrConfig)
							End If
						End Using
					End Using
				End Using

			Catch tex As Threading.ThreadAbortException
				tcTrace.Exception(tex)
				Throw

			Catch ex As Exception
				tcTrace.Exception(ex)
				Throw New ApplicationException("clsDbConfig.GetDataRow: Error retrieving data from table ""Config"": " & ex.Message, ex)

			End Try
		End Using
	End Function

	''' <summary>
	''' Returns the whole Config table on the caller's connection. An empty table comes back rather
	''' than Nothing, and any failure is thrown instead of returned.
	''' </summary>
	Friend Shared Function GetDataTable(scConnection As SqlConnection) As clsDtConfig
		Using tcTrace As New modPerformance.TraceObject

			Try

				Dim strSQL As String = "SELECT [fldConfigKey], [fldConfigValue], [ConfigDescription] FROM [Config]"
				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						GetDataTable = New clsDtConfig
						' Unlike the dataset methods, no table name is given, so the rows go
						' straight into the typed table.
						sdaAdapter.Fill(GetDataTable)
					End Using
				End Using

			Catch tex As Threading.ThreadAbortException
				tcTrace.Exception(tex)
				Throw

			Catch ex As Exception
				tcTrace.Exception(ex)
				' As in the other methods, the cause is kept as InnerException.
				Throw New ApplicationException("clsDbConfig.GetDataTable: Error retrieving data from table ""Config"": " & ex.Message, ex)

			End Try
		End Using
	End Function

	' Only column names, brackets, dots, commas and spaces (with ASC/DESC) are allowed in a sort clause
	Private Shared Sub CheckConfigOrderBy(strOrderBy As String)
		' \w allows letters, digits and underscores, and \s allows any whitespace. "fldConfigKey
		' DESC, [fldConfigValue]" passes, while quotes, semicolons, hyphens and parentheses are
		' rejected.
		' Each comma-separated item is one column name, optionally dotted or bracketed, followed
		' by at most ASC or DESC.
		Dim strName As String = "(?:\[[\w\s\.]+\]|\w+)"
		' One item is a name or a dotted chain such as [Config].[fldConfigValue], optionally
		' followed by ASC or DESC. Because \w matches digits, a bare ordinal such as "2" also
		' passes.
		Dim strItem As String = strName & "(?:\." & strName & ")*(?:\s+(?:ASC|DESC))?"
		' Nothing skips the check entirely, and empty or all-whitespace text matches because the
		' whole list is optional. IgnoreCase lets "asc" pass, while "fldConfigKey DESC NULLS"
		' fails because only one keyword may follow a name.
		If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, "^\s*(?:" & strItem & "(?:\s*,\s*" & strItem & ")*)?\s*$", RegexOptions.IgnoreCase) Then
			' The callers invoke this inside their Try, so this exception reaches the caller
			' wrapped in another ApplicationException.
			Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
		End If
	End Sub

End Class

' Reads rows of the Supplier table into typed results: either a clsDtSupplier table, or a
' clsDsSupplier data set filled under the table name "Supplier". Every query selects the same
' sixteen columns. Filters come either as one supplier code or as a ParamArray of SqlParameter
' objects; each parameter's name, minus its leading '@', becomes a column in an AND-joined WHERE
' clause. Sort variants append caller-supplied ORDER BY text only after IsSafeSupplierOrderBy
' accepts it. Each getter runs inside a TraceObject and reports exceptions to it, wrapping
' failures in ApplicationException except thread aborts; none of them disposes the caller's
' connection.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Partial Public NotInheritable Class clsDbSupplier

#Region "Getters"

	''' <summary>
	''' Accepts one or more comma-separated column names, each optionally in square brackets and
	''' optionally followed by ASC or DESC in any letter case, with whitespace allowed around them.
	''' For example, "fldSupplierName DESC, [fldSupplierCode]" passes, while Nothing, an empty
	''' string, "fldSupplierName;" or "LEN(fldSupplierName)" return False, because only word
	''' characters, brackets, spaces and commas can match. Whether the column exists is not checked
	''' here; an unknown name fails only when the query runs.
	''' </summary>
	Private Shared Function IsSafeSupplierOrderBy(strOrderBy As String) As Boolean
		Return strOrderBy IsNot Nothing AndAlso Regex.IsMatch(strOrderBy, "^\s*\[?\w+\]?(\s+(ASC|DESC))?(\s*,\s*\[?\w+\]?(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase)
	End Function

	''' <summary>
	''' Returns matching rows in a clsDtSupplier, using LIKE for string-valued parameters and
	''' equality for all others, so callers put any wildcards into the string values themselves.
	''' With no parameters the WHERE clause is omitted and the whole table is returned.
	''' </summary>
	Friend Shared Function GetDataTableLike(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDtSupplier
		' The TraceObject is disposed on every exit path, including the Return inside the nested
		' Using blocks and the rethrows from the Catch blocks.
		Using objTrace As New TraceObject
			Try
				Dim strSql As String
				Dim aspParameter As SqlParameter
				' Collects one predicate per parameter; they are joined with AND, so a row must
				' satisfy every condition to be returned.
				Dim astrWhere As New List(Of String)
				strSql = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier]"
				For Each aspParameter In aspParams
					' The regex below also requires the '@'; this earlier check only gives a more
					' specific message. Both exceptions are thrown inside the Try, so callers
					' receive them as the InnerException of the outer ApplicationException.
					If Not aspParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParameter.ParameterName)
					End If
					' Only word characters may follow the '@', because the name is pasted into the
					' SQL text twice: once as a bracketed column name and once as the placeholder.
					If Not Regex.IsMatch(aspParameter.ParameterName, "^@\w+$") Then
						Throw New ApplicationException("Invalid parameter name. Parameter: " & aspParameter.ParameterName)
					End If
					' A parameter whose Value is Nothing, DBNull or any non-string type takes the
					' equality branch.
					If TypeOf aspParameter.Value Is String Then
						' Trimming '@' turns "@fldSupplierName" into the column [fldSupplierName].
						' With @fldSupplierName = "Ac%" and @fldSupplierActive = True, the clause
						' becomes "WHERE [fldSupplierName] LIKE @fldSupplierName AND
						' [fldSupplierActive] = @fldSupplierActive".
						astrWhere.Add("[" & aspParameter.ParameterName.Trim(New Char() {CType("@", Char)}) & "] LIKE " & aspParameter.ParameterName)
					Else
						astrWhere.Add("[" & aspParameter.ParameterName.Trim(New Char() {CType("@", Char)}) & "] = " & aspParameter.ParameterName)
					End If
				Next
				If astrWhere.Count > 0 Then
					strSql &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If
				Using scmdCommand As New SqlCommand(strSql, scConnection)
					' Allows 60 seconds per query instead of the SqlCommand default of 30.
					scmdCommand.CommandTimeout = 60
					' The caller's own SqlParameter objects are added, so they match the
					' placeholders generated above one for one.
					scmdCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapater As New SqlDataAdapter(scmdCommand)
						Dim dtResults As New clsDtSupplier
						' Fill opens the connection if it is closed and closes it again
						' afterwards; an already open connection stays open. Result columns map
						' onto the typed table's columns by name.
						sdaDataAdapater.Fill(dtResults)
						Return dtResults
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				' Thread aborts are traced and rethrown with Throw, so the original exception and
				' its stack reach the caller unwrapped.
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				' Any other failure, including the validation exceptions above and SQL errors, is
				' traced and then wrapped. The message prefix "clsDbSupplier.GetDataTable:" is
				' shared by the table getters in this file.
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Filters the same way as GetDataTableLike, then adds an ORDER BY clause taken verbatim from
	''' strOrderBy once it passes IsSafeSupplierOrderBy.
	''' </summary>
	Friend Shared Function GetDataTableLikeSort(strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDtSupplier
		Using objTrace As New TraceObject
			Try
				Dim strSql As String
				Dim aspParameter As SqlParameter
				Dim astrWhere As New List(Of String)
				strSql = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier]"
				For Each aspParameter In aspParams
					If Not aspParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParameter.ParameterName)
					End If
					If Not Regex.IsMatch(aspParameter.ParameterName, "^@\w+$") Then
						Throw New ApplicationException("Invalid parameter name. Parameter: " & aspParameter.ParameterName)
					End If
					If TypeOf aspParameter.Value Is String Then
						astrWhere.Add("[" & aspParameter.ParameterName.Trim(New Char() {CType("@", Char)}) & "] LIKE " & aspParameter.ParameterName)
					Else
						astrWhere.Add("[" & aspParameter.ParameterName.Trim(New Char() {CType("@", Char)}) & "] = " & aspParameter.ParameterName)
					End If
				Next
				If astrWhere.Count > 0 Then
					strSql &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If
				' The sort text is checked after the parameter loop, so a bad parameter name is
				' reported before a bad sort order. A Nothing or empty strOrderBy is rejected
				' rather than simply leaving out the ORDER BY.
				If Not IsSafeSupplierOrderBy(strOrderBy) Then
					Throw New ApplicationException("Invalid sort order: " & strOrderBy)
				End If
				' ORDER BY must follow WHERE in the SQL text, which is why it is appended last.
				strSql &= " ORDER BY " & strOrderBy
				Using scmdCommand As New SqlCommand(strSql, scConnection)
					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapater As New SqlDataAdapter(scmdCommand)
						Dim dtResults As New clsDtSupplier
						sdaDataAdapater.Fill(dtResults)
						Return dtResults
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns the rows whose fldSupplierCode equals strfldSupplierCode in a clsDtSupplier; an
	''' empty table means no match.
	''' </summary>
	Friend Shared Function GetDataTable(scConnection As SqlConnection, strfldSupplierCode As String) As clsDtSupplier
		Using objTrace As New TraceObject
			Try
				Dim strSql As String
				strSql = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier] WHERE [fldSupplierCode] = @fldSupplierCode"
				Using scmdCommand As New SqlCommand(strSql, scConnection)

					scmdCommand.CommandTimeout = 60
					' AddWithValue infers NVarChar from the String value. A Nothing code leaves
					' the parameter value null, which SqlClient reports as a missing parameter
					' when the query runs; that error surfaces through the wrapping catch below.
					scmdCommand.Parameters.AddWithValue("@fldSupplierCode", strfldSupplierCode)
					Using sdaDataAdapater As New SqlDataAdapter(scmdCommand)
						Dim dtResults As New clsDtSupplier
						' Fill returns the typed table even when no rows match, so callers test
						' its row count rather than comparing it with Nothing.
						sdaDataAdapater.Fill(dtResults)
						Return dtResults
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Looks up by code as GetDataTable does, with a validated ORDER BY; here the sort text is
	''' checked before any SQL is built.
	''' </summary>
	Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, strfldSupplierCode As String) As clsDtSupplier
		Using objTrace As New TraceObject
			Try
				Dim strSql As String
				If Not IsSafeSupplierOrderBy(strOrderBy) Then
					Throw New ApplicationException("Invalid sort order: " & strOrderBy)
				End If
				strSql = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier] WHERE [fldSupplierCode] = @fldSupplierCode ORDER BY " & strOrderBy
				Using scmdCommand As New SqlCommand(strSql, scConnection)

					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddWithValue("@fldSupplierCode", strfldSupplierCode)
					Using sdaDataAdapater As New SqlDataAdapter(scmdCommand)
						Dim dtResults As New clsDtSupplier
						sdaDataAdapater.Fill(dtResults)
						Return dtResults
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Fills a clsDsSupplier with every Supplier row, with no filter and no order.
	''' </summary>
	Friend Shared Function GetDataSet(scConnection As SqlConnection) As clsDsSupplier
		Using objTrace As New TraceObject
			Try
				Dim strSql As String
				strSql = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier]"
				Using scmdCommand As New SqlCommand(strSql, scConnection)
					scmdCommand.CommandTimeout = 60
					Using sdaDataAdapater As New SqlDataAdapter(scmdCommand)
						Dim dsResults As New clsDsSupplier
						' Naming the source table "Supplier" makes Fill load the rows into the
						' data set's table of that name instead of a default "Table".
						sdaDataAdapater.Fill(dsResults, "Supplier")
						Return dsResults
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				' All data-set getters in this file share the "clsDbSupplier.GetDataSet:" prefix
				' in their wrapped messages.
				Throw New ApplicationException("clsDbSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns all rows ordered by strOrderBy; the order is validated first, so invalid text throws
	''' before the command is created.
	''' </summary>
	Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection) As clsDsSupplier
		Using objTrace As New TraceObject
			Try
				Dim strSql As String
				If Not IsSafeSupplierOrderBy(strOrderBy) Then
					Throw New ApplicationException("Invalid sort order: " & strOrderBy)
				End If
				strSql = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier] ORDER BY " & strOrderBy
				Using scmdCommand As New SqlCommand(strSql, scConnection)
					scmdCommand.CommandTimeout = 60
					Using sdaDataAdapater As New SqlDataAdapter(scmdCommand)
						Dim dsResults As New clsDsSupplier
						sdaDataAdapater.Fill(dsResults, "Supplier")
						Return dsResults
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	Friend Shared Function GetDataSet(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsSupplier
		Using objTrace As New TraceObject
			Try
				Dim strSql As String
				Dim aspParameter As SqlParameter
				Dim astrWhere As New List(Of String)
				strSql = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier]"
				For Each aspParameter In aspParams
					If Not aspParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParameter.ParameterName)
					End If
					If Not Regex.IsMatch(aspParameter.ParameterName, "^@\w+$") Then
						Throw New ApplicationException("Invalid parameter name. Parameter: " & aspParameter.ParameterName)
					End If
					' For example, @fldSupplierCode = "S01" yields "[fldSupplierCode] =
					' @fldSupplierCode".
					astrWhere.Add("[" & aspParameter.ParameterName.Trim(New Char() {CType("@", Char)}) & "] = " & aspParameter.ParameterName)
				Next
				If astrWhere.Count > 0 Then
					strSql &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If
				Using scmdCommand As New SqlCommand(strSql, scConnection)
					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapater As New SqlDataAdapter(scmdCommand)
						Dim dsResults As New clsDsSupplier
						sdaDataAdapater.Fill(dsResults, "Supplier")
						Return dsResults
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Applies the same equality filter as the parameterised GetDataSet, then the validated ORDER
	''' BY.
	''' </summary>
	Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsSupplier
		Using objTrace As New TraceObject
			Try
				Dim strSql As String
				Dim aspParameter As SqlParameter
				Dim astrWhere As New List(Of String)
				strSql = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier]"
				For Each aspParameter In aspParams
					If Not aspParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParameter.ParameterName)
					End If
					If Not Regex.IsMatch(aspParameter.ParameterName, "^@\w+$") Then
						Throw New ApplicationException("Invalid parameter name. Parameter: " & aspParameter.ParameterName)
					End If
					astrWhere.Add("[" & aspParameter.ParameterName.Trim(New Char() {CType("@", Char)}) & "] = " & aspParameter.ParameterName)
				Next
				If astrWhere.Count > 0 Then
					strSql &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If
				' Checked after the WHERE loop, so parameter-name errors are reported before
				' sort-order errors.
				If Not IsSafeSupplierOrderBy(strOrderBy) Then
					Throw New ApplicationException("Invalid sort order: " & strOrderBy)
				End If
				strSql &= " ORDER BY " & strOrderBy
				Using scmdCommand As New SqlCommand(strSql, scConnection)
					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapater As New SqlDataAdapter(scmdCommand)
						Dim dsResults As New clsDsSupplier
						sdaDataAdapater.Fill(dsResults, "Supplier")
						Return dsResults
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Works like GetDataTableLike but returns a data set: string values are matched with LIKE,
	''' others with equality, all joined by AND.
	''' </summary>
	Friend Shared Function GetDataSetLike(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsSupplier
		Using objTrace As New TraceObject
			Try
				Dim strSql As String
				Dim aspParameter As SqlParameter
				Dim astrWhere As New List(Of String)
				strSql = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier]"
				For Each aspParameter In aspParams
					If Not aspParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParameter.ParameterName)
					End If
					If Not Regex.IsMatch(aspParameter.ParameterName, "^@\w+$") Then
						Throw New ApplicationException("Invalid parameter name. Parameter: " & aspParameter.ParameterName)
					End If
					' A value such as "%Pty%" therefore matches any row containing that text. A
					' string without wildcards behaves like equality, apart from LIKE's own
					' special characters such as '_' and '['.
					If TypeOf aspParameter.Value Is String Then
						astrWhere.Add("[" & aspParameter.ParameterName.Trim(New Char() {CType("@", Char)}) & "] LIKE " & aspParameter.ParameterName)
					Else
						astrWhere.Add("[" & aspParameter.ParameterName.Trim(New Char() {CType("@", Char)}) & "] = " & aspParameter.ParameterName)
					End If
				Next
				If astrWhere.Count > 0 Then
					strSql &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If
				Using scmdCommand As New SqlCommand(strSql, scConnection)
					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapater As New SqlDataAdapter(scmdCommand)
						Dim dsResults As New clsDsSupplier
						sdaDataAdapater.Fill(dsResults, "Supplier")
						Return dsResults
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Works like GetDataTableLikeSort but returns a data set: LIKE or equality filtering followed
	''' by the validated ORDER BY.
	''' </summary>
	Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDsSupplier
		Using objTrace As New TraceObject
			Try
				Dim strSql As String
				Dim aspParameter As SqlParameter
				Dim astrWhere As New List(Of String)
				strSql = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier]"
				For Each aspParameter In aspParams
					If Not aspParameter.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParameter.ParameterName)
					End If
					If Not Regex.IsMatch(aspParameter.ParameterName, "^@\w+$") Then
						Throw New ApplicationException("Invalid parameter name. Parameter: " & aspParameter.ParameterName)
					End If
					If TypeOf aspParameter.Value Is String Then
						astrWhere.Add("[" & aspParameter.ParameterName.Trim(New Char() {CType("@", Char)}) & "] LIKE " & aspParameter.ParameterName)
					Else
						astrWhere.Add("[" & aspParameter.ParameterName.Trim(New Char() {CType("@", Char)}) & "] = " & aspParameter.ParameterName)
					End If
				Next
				If astrWhere.Count > 0 Then
					strSql &= " WHERE " & Join(astrWhere.ToArray, " AND ")
				End If
				' Nothing or empty sort text throws here; callers who want no ordering use
				' GetDataSetLike instead.
				If Not IsSafeSupplierOrderBy(strOrderBy) Then
					Throw New ApplicationException("Invalid sort order: " & strOrderBy)
				End If
				strSql &= " ORDER BY " & strOrderBy
				Using scmdCommand As New SqlCommand(strSql, scConnection)
					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapater As New SqlDataAdapter(scmdCommand)
						Dim dsResults As New clsDsSupplier
						sdaDataAdapater.Fill(dsResults, "Supplier")
						Return dsResults
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Runs the same code lookup as GetDataTable but returns the rows inside a clsDsSupplier, under
	''' the table name "Supplier".
	''' </summary>
	Friend Shared Function GetDataSet(scConnection As SqlConnection, strfldSupplierCode As String) As clsDsSupplier
		Using objTrace As New TraceObject
			Try
				Dim strSql As String
				strSql = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier] WHERE [fldSupplierCode] = @fldSupplierCode"
				Using scmdCommand As New SqlCommand(strSql, scConnection)

					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddWithValue("@fldSupplierCode", strfldSupplierCode)
					Using sdaDataAdapater As New SqlDataAdapter(scmdCommand)
						Dim dsResults As New clsDsSupplier
						sdaDataAdapater.Fill(dsResults, "Supplier")
						Return dsResults
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Looks up by code with a validated ORDER BY and returns a data set; the order is checked
	''' before the SQL text is built.
	''' </summary>
	Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, strfldSupplierCode As String) As clsDsSupplier
		Using objTrace As New TraceObject
			Try
				Dim strSql As String
				If Not IsSafeSupplierOrderBy(strOrderBy) Then
					Throw New ApplicationException("Invalid sort order: " & strOrderBy)
				End If
				' With a single code, the ORDER BY only matters when several rows share that code.
				strSql = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier] WHERE [fldSupplierCode] = @fldSupplierCode ORDER BY " & strOrderBy
				Using scmdCommand As New SqlCommand(strSql, scConnection)

					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddWithValue("@fldSupplierCode", strfldSupplierCode)
					Using sdaDataAdapater As New SqlDataAdapter(scmdCommand)
						Dim dsResults As New clsDsSupplier
						sdaDataAdapater.Fill(dsResults, "Supplier")
						Return dsResults
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	''' <summary>
	''' Runs the same query as GetDataSet(scConnection, strfldSupplierCode) and returns the same
	''' data set shape; only the wrapped-message prefix, "clsDbSupplier.GetRecord:", differs.
	''' </summary>
	Friend Shared Function GetRecord(scConnection As SqlConnection, strfldSupplierCode As String) As clsDsSupplier
		Using objTrace As New TraceObject
			Try
				Dim strSql As String
				strSql = "SELECT [fldSupplierCode], [fldSupplierName], [fldSupplierAddress], [fldSupplierCity], [fldSupplierPostCode], [fldSupplierTel], [fldSupplierFax], [fldSupplierEmail], [fldSupplierWeb], [fldSupplierABN], [fldSupplierContact1], [fldSupplierContact2], [fldSupplierActive], [fldSupplierState], [fldSupplierTerms], [fldSupplierExcludeExport] FROM [Supplier] WHERE [fldSupplierCode] = @fldSupplierCode"
				Using scmdCommand As New SqlCommand(strSql, scConnection)

					scmdCommand.CommandTimeout = 60
					scmdCommand.Parameters.AddWithValue("@fldSupplierCode", strfldSupplierCode)
					Using sdaDataAdapater As New SqlDataAdapter(scmdCommand)
						Dim dsResults As New clsDsSupplier
						' An unknown code gives an empty "Supplier" table rather than an
						' exception.
						sdaDataAdapater.Fill(dsResults, "Supplier")
						Return dsResults
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSupplier.GetRecord: Error retrieving data from table ""Supplier"": " & ex.Message, ex)
			End Try
		End Using
	End Function

#End Region

End Class

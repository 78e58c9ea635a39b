' Reads rows of the DISCOUNTTYPE table into typed dataset, table and row objects. Every method
' builds a SELECT of the same four columns, optionally adds a WHERE clause built from SqlParameter
' names or from an ID, and optionally adds an ORDER BY that must first pass CheckedOrderBy. The
' dataset and record methods open and close their own connection from g_strConnectionString, while
' the DataRow and DataTable methods run on a connection the caller passes in and leave its
' lifetime to the caller. Every method runs inside a TraceObject and reports exceptions to it.
' ThreadAbortException is rethrown unchanged, and any other exception is wrapped in an
' ApplicationException that keeps the original as its inner exception.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Partial Public NotInheritable Class clsDbDISCOUNTTYPE

	''' <summary>
	''' Guards the only place where caller text is joined straight into SQL: the ORDER BY clause. It
	''' returns the input unchanged when it has the expected shape and throws otherwise.
	''' </summary>
	Private Shared Function CheckedOrderBy(ByVal strOrderBy As String) As String
		' Accepts a comma-separated list of column names, each optionally in brackets, optionally
		' prefixed by one bracketed or plain qualifier and a dot, and optionally followed by ASC
		' or DESC. For example "fldDiscountTypeDescription DESC, [fldDiscountTypeID]" matches,
		' while any text containing a semicolon, quote, parenthesis or a second word after the
		' column fails.
		Const strPattern As String = "^\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?(\s*,\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?)*\s*$"
		' A Nothing input is rejected before Regex.IsMatch, which would throw
		' ArgumentNullException on it. IgnoreCase lets "asc" and "Desc" through. An empty or
		' whitespace-only string also fails, because at least one name is required.
		If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, strPattern, RegexOptions.IgnoreCase) Then
			Throw New ApplicationException("Invalid sort order: " & strOrderBy)
		End If
		Return strOrderBy
	End Function

	''' <summary>
	''' Returns every row whose columns match all given parameters. Each parameter names its column
	''' by its ParameterName, and string values are compared with LIKE. With no parameters it
	''' returns the whole table.
	''' </summary>
	Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsDISCOUNTTYPE
		Using objTrace As New TraceObject
			Dim dsLocal As clsDsDISCOUNTTYPE
			Try
				Dim strSQL As String
				Dim prmCurParam As SqlParameter
				' Collects one condition per parameter. The conditions are later joined with AND,
				' so every condition must hold for a row to be returned.
				Dim lstParams As New Generic.List(Of String)
				strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"
				For Each prmCurParam In aspParams
					' Each parameter name must start with "@" because the same name is used both
					' as the SQL placeholder and, stripped, as the column name. This throw happens
					' inside the Try, so the caller receives it wrapped in the outer
					' ApplicationException.
					If Not prmCurParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmCurParam.ParameterName)
					If TypeOf (prmCurParam.Value) Is String Then
						' Trim removes "@" from both ends to give the column name. Because the
						' comparison is LIKE, wildcards in the value take effect. For example,
						' @fldDiscountTypeDescription = "Sen%" produces
						' "[fldDiscountTypeDescription] LIKE @fldDiscountTypeDescription" and
						' matches descriptions starting with "Sen".
						lstParams.Add("[" & prmCurParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & prmCurParam.ParameterName)
					Else
						' Values that are not strings compare with "=". This includes
						' DBNull.Value, which under the default ANSI_NULLS setting matches no row.
						lstParams.Add("[" & prmCurParam.ParameterName.Trim(New Char() {"@"}) & "] = " & prmCurParam.ParameterName)
					End If
				Next
				' Without this check an empty parameter list would leave a dangling " WHERE ", so
				' zero parameters instead select the whole table.
				If lstParams.Count > 0 Then
					strSQL &= " WHERE " & Join(lstParams.ToArray(), " AND ")
				End If
				' The connection is created and disposed here, so the returned dataset is
				' disconnected and each call costs a separate open.
				Using cnLocal As New SqlConnection(g_strConnectionString)
					cnLocal.Open()
					Using cmdSelect As New SqlCommand(strSQL, cnLocal)
						' Queries that run longer than 5 seconds fail with a SqlException, which
						' reaches the caller wrapped by the generic Catch below.
						cmdSelect.CommandTimeout = 5
						' The caller's own SqlParameter objects are attached to this command. A
						' parameter that is still held by another command's collection is rejected
						' by SqlClient, so callers should build fresh parameters for each call.
						cmdSelect.Parameters.AddRange(aspParams)
						Using daTable As New SqlDataAdapter(cmdSelect)
							dsLocal = New clsDsDISCOUNTTYPE
							' Filling under the table name "DISCOUNTTYPE" maps the result onto the
							' typed table of that name in clsDsDISCOUNTTYPE instead of creating a
							' new untyped table.
							daTable.Fill(dsLocal, "DISCOUNTTYPE")
						End Using
					End Using
					' The explicit Close runs before the Using block disposes the connection.
					' Disposing alone would close it as well.
					cnLocal.Close()
				End Using
			Catch Ex As Threading.ThreadAbortException
				' A thread abort is traced and then rethrown as is, so it is not turned into an
				' ApplicationException. Removing this clause would let the generic Catch wrap it.
				objTrace.Exception(Ex)
				Throw
			Catch Ex As Exception
				objTrace.Exception(Ex)
				' Wraps every other failure, including the bad "@" prefix check, with a label and
				' the table name, and keeps Ex as the inner exception so the SqlException details
				' survive.
				Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataSet: Error retrieving data from table ""DISCOUNTTYPE"": " & Ex.Message, Ex)
			End Try
			' This line is reached only when the Try finished, so dsLocal has always been assigned
			' here.
			Return dsLocal
		End Using
	End Function

	''' <summary>
	''' Works the same as GetDataSetLike, building LIKE for strings and "=" otherwise, and then
	''' appends an ORDER BY taken from strOrderBy.
	''' </summary>
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsDISCOUNTTYPE
		Using objTrace As New TraceObject
			Dim dsLocal As clsDsDISCOUNTTYPE
			Try
				Dim strSQL As String
				Dim prmCurParam As SqlParameter
				Dim lstParams As New Generic.List(Of String)
				strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"
				For Each prmCurParam In aspParams
					If Not prmCurParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmCurParam.ParameterName)
					If TypeOf (prmCurParam.Value) Is String Then
						lstParams.Add("[" & prmCurParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & prmCurParam.ParameterName)
					Else
						lstParams.Add("[" & prmCurParam.ParameterName.Trim(New Char() {"@"}) & "] = " & prmCurParam.ParameterName)
					End If
				Next
				If lstParams.Count > 0 Then
					strSQL &= " WHERE " & Join(lstParams.ToArray(), " AND ")
				End If
				' ORDER BY has to come after the WHERE clause. CheckedOrderBy throws inside the
				' Try before any connection opens, so invalid sort text shows up as the wrapped
				' ApplicationException.
				strSQL &= " ORDER BY " & CheckedOrderBy(strOrderBy)
				Using cnLocal As New SqlConnection(g_strConnectionString)
					cnLocal.Open()
					Using cmdSelect As New SqlCommand(strSQL, cnLocal)
						cmdSelect.CommandTimeout = 5
						cmdSelect.Parameters.AddRange(aspParams)
						Using daTable As New SqlDataAdapter(cmdSelect)
							dsLocal = New clsDsDISCOUNTTYPE
							daTable.Fill(dsLocal, "DISCOUNTTYPE")
						End Using
					End Using
					cnLocal.Close()
				End Using
			Catch Ex As Threading.ThreadAbortException
				objTrace.Exception(Ex)
				Throw
			Catch Ex As Exception
				objTrace.Exception(Ex)
				Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataSet: Error retrieving data from table ""DISCOUNTTYPE"": " & Ex.Message, Ex)
			End Try
			Return dsLocal
		End Using
	End Function

	''' <summary>
	''' Returns a dataset holding the rows with the given ID. When no row matches, the typed table
	''' is simply empty.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal lngfldDiscountTypeID As Long) As clsDsDISCOUNTTYPE
		Using objTrace As New TraceObject
			Dim dsLocal As clsDsDISCOUNTTYPE
			Try
				Dim strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE] WHERE [fldDiscountTypeID] = @fldDiscountTypeID"
				Using cnLocal As New SqlConnection(g_strConnectionString)
					cnLocal.Open()
					Using cmdSelect As New SqlCommand(strSQL, cnLocal)
						cmdSelect.CommandTimeout = 5
						' AddWithValue infers the SQL type from the Long argument, so the ID is
						' sent as a bigint parameter.
						cmdSelect.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)
						Using daTable As New SqlDataAdapter(cmdSelect)
							dsLocal = New clsDsDISCOUNTTYPE
							daTable.Fill(dsLocal, "DISCOUNTTYPE")
						End Using
					End Using
					cnLocal.Close()
				End Using
			Catch Ex As Threading.ThreadAbortException
				objTrace.Exception(Ex)
				Throw
			Catch Ex As Exception
				objTrace.Exception(Ex)
				Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataSet: Error retrieving data from table ""DISCOUNTTYPE"": " & Ex.Message, Ex)
			End Try
			Return dsLocal
		End Using
	End Function

	''' <summary>
	''' The same ID query as GetDataSet, with the rows ordered by the validated strOrderBy. Note
	''' that the sort text comes first in the argument list.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal lngfldDiscountTypeID As Long) As clsDsDISCOUNTTYPE
		Using objTrace As New TraceObject
			Dim dsLocal As clsDsDISCOUNTTYPE
			Try
				' The ORDER BY is checked while the string is built, so invalid sort text fails
				' without a round trip to the server.
				Dim strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE] WHERE [fldDiscountTypeID] = @fldDiscountTypeID ORDER BY " & CheckedOrderBy(strOrderBy)
				Using cnLocal As New SqlConnection(g_strConnectionString)
					cnLocal.Open()
					Using cmdSelect As New SqlCommand(strSQL, cnLocal)
						cmdSelect.CommandTimeout = 5
						cmdSelect.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)
						Using daTable As New SqlDataAdapter(cmdSelect)
							dsLocal = New clsDsDISCOUNTTYPE
							daTable.Fill(dsLocal, "DISCOUNTTYPE")
						End Using
					End Using
					cnLocal.Close()
				End Using
			Catch Ex As Threading.ThreadAbortException
				objTrace.Exception(Ex)
				Throw
			Catch Ex As Exception
				objTrace.Exception(Ex)
				Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataSet: Error retrieving data from table ""DISCOUNTTYPE"": " & Ex.Message, Ex)
			End Try
			Return dsLocal
		End Using
	End Function
	
	''' <summary>
	''' Runs exactly the same query as GetDataSet(Long). Only the label in the wrapped error message
	''' differs.
	''' </summary>
	Friend Shared Function GetRecord(ByVal lngfldDiscountTypeID As Long) As clsDsDISCOUNTTYPE
		Using objTrace As New TraceObject
			Dim dsLocal As clsDsDISCOUNTTYPE
			Try
				Dim strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE] WHERE [fldDiscountTypeID] = @fldDiscountTypeID"
				Using cnLocal As New SqlConnection(g_strConnectionString)
					cnLocal.Open()
					Using cmdSelect As New SqlCommand(strSQL, cnLocal)
						cmdSelect.CommandTimeout = 5
						cmdSelect.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)
						Using daTable As New SqlDataAdapter(cmdSelect)
							dsLocal = New clsDsDISCOUNTTYPE
							daTable.Fill(dsLocal, "DISCOUNTTYPE")
						End Using
					End Using
					cnLocal.Close()
				End Using
			Catch Ex As Threading.ThreadAbortException
				objTrace.Exception(Ex)
				Throw
			Catch Ex As Exception
				objTrace.Exception(Ex)
				Throw New ApplicationException("clsDbDISCOUNTTYPE.GetRecord: Error retrieving data from table ""DISCOUNTTYPE"": " & Ex.Message, Ex)
			End Try
			Return dsLocal
		End Using
	End Function

	''' <summary>
	''' Unlike GetRecordLike, every parameter here, strings included, is compared with "=". For
	''' example, "Sen%" matches only a description that is literally "Sen%".
	''' </summary>
	Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsDISCOUNTTYPE
		Using objTrace As New TraceObject
			Dim dsLocal As clsDsDISCOUNTTYPE
			Try
				Dim strSQL As String
				Dim prmCurParam As SqlParameter
				Dim lstParams As New Generic.List(Of String)
				strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"
				For Each prmCurParam In aspParams
					If Not prmCurParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmCurParam.ParameterName)
					' Column names again come from the parameter names with "@" trimmed. Zero
					' parameters skip the WHERE clause below and return the whole table.
					lstParams.Add("[" & prmCurParam.ParameterName.Trim(New Char() {"@"}) & "] = " & prmCurParam.ParameterName)
				Next
				If lstParams.Count > 0 Then
					strSQL &= " WHERE " & Join(lstParams.ToArray(), " AND ")
				End If
				Using cnLocal As New SqlConnection(g_strConnectionString)
					cnLocal.Open()
					Using cmdSelect As New SqlCommand(strSQL, cnLocal)
						cmdSelect.CommandTimeout = 5
						cmdSelect.Parameters.AddRange(aspParams)
						Using daTable As New SqlDataAdapter(cmdSelect)
							dsLocal = New clsDsDISCOUNTTYPE
							daTable.Fill(dsLocal, "DISCOUNTTYPE")
						End Using
					End Using
					cnLocal.Close()
				End Using
			Catch Ex As Threading.ThreadAbortException
				objTrace.Exception(Ex)
				Throw
			Catch Ex As Exception
				objTrace.Exception(Ex)
				Throw New ApplicationException("clsDbDISCOUNTTYPE.GetRecord: Error retrieving data from table ""DISCOUNTTYPE"": " & Ex.Message, Ex)
			End Try
			Return dsLocal
		End Using
	End Function

	''' <summary>
	''' Builds the same LIKE and "=" filter as GetDataSetLike and fills the same typed dataset. Only
	''' the label in the wrapped error message differs.
	''' </summary>
	Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsDISCOUNTTYPE
		Using objTrace As New TraceObject
			Dim dsLocal As clsDsDISCOUNTTYPE
			Try
				Dim strSQL As String
				Dim prmCurParam As SqlParameter
				Dim lstParams As New Generic.List(Of String)
				strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"
				For Each prmCurParam In aspParams
					If Not prmCurParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmCurParam.ParameterName)
					If TypeOf (prmCurParam.Value) Is String Then
						lstParams.Add("[" & prmCurParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & prmCurParam.ParameterName)
					Else
						lstParams.Add("[" & prmCurParam.ParameterName.Trim(New Char() {"@"}) & "] = " & prmCurParam.ParameterName)
					End If
				Next
				If lstParams.Count > 0 Then
					strSQL &= " WHERE " & Join(lstParams.ToArray(), " AND ")
				End If
				Using cnLocal As New SqlConnection(g_strConnectionString)
					cnLocal.Open()
					Using cmdSelect As New SqlCommand(strSQL, cnLocal)
						cmdSelect.CommandTimeout = 5
						cmdSelect.Parameters.AddRange(aspParams)
						Using daTable As New SqlDataAdapter(cmdSelect)
							dsLocal = New clsDsDISCOUNTTYPE
							daTable.Fill(dsLocal, "DISCOUNTTYPE")
						End Using
					End Using
					cnLocal.Close()
				End Using
			Catch Ex As Threading.ThreadAbortException
				objTrace.Exception(Ex)
				Throw
			Catch Ex As Exception
				objTrace.Exception(Ex)
				Throw New ApplicationException("clsDbDISCOUNTTYPE.GetRecord: Error retrieving data from table ""DISCOUNTTYPE"": " & Ex.Message, Ex)
			End Try
			Return dsLocal
		End Using
	End Function

	''' <summary>
	''' Returns the first row of the whole table, or Nothing when the table is empty. It runs on the
	''' caller's connection.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrDISCOUNTTYPE
		Using objTrace As New TraceObject
			Dim drLocal As clsDrDISCOUNTTYPE = Nothing
			Try
				Dim strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"
				' The caller owns scConnection, and nothing here disposes it. SqlDataAdapter.Fill
				' opens a closed connection and closes it again afterwards, and leaves an already
				' open connection open.
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					cmdSelect.CommandTimeout = 5
					Using daTable As New SqlDataAdapter(cmdSelect)
						Using dtTable As New clsDtDISCOUNTTYPE
							daTable.Fill(dtTable)
							' With no WHERE and no ORDER BY, which row comes first is up to the
							' server. Callers get Nothing, not an exception, when there are no
							' rows.
							If dtTable.Rows.Count > 0 Then drLocal = dtTable.Rows(0)
						End Using
					End Using
				End Using
			Catch Ex As Threading.ThreadAbortException
				objTrace.Exception(Ex)
				Throw
			Catch Ex As Exception
				objTrace.Exception(Ex)
				Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataRow: Error retrieving data from table ""DISCOUNTTYPE"": " & Ex.Message, Ex)
			End Try
			Return drLocal
		End Using
	End Function

	''' <summary>
	''' Returns the first row whose columns equal all the parameter values, using exact "=" even for
	''' strings, on the caller's connection.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrDISCOUNTTYPE
		Using objTrace As New TraceObject
			Dim drLocal As clsDrDISCOUNTTYPE = Nothing
			Try
				Dim strSQL As String
				Dim prmCurParam As SqlParameter
				Dim lstParams As New Generic.List(Of String)
				strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"
				For Each prmCurParam In aspParams
					If Not prmCurParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmCurParam.ParameterName)
					lstParams.Add("[" & prmCurParam.ParameterName.Trim(New Char() {"@"}) & "] = " & prmCurParam.ParameterName)
				Next
				If lstParams.Count > 0 Then
					strSQL &= " WHERE " & Join(lstParams.ToArray(), " AND ")
				End If
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					cmdSelect.CommandTimeout = 5
					' The same rule as the other parameter methods applies here: the caller's
					' SqlParameter objects become part of this command's collection.
					cmdSelect.Parameters.AddRange(aspParams)
					Using daTable As New SqlDataAdapter(cmdSelect)
						Using dtTable As New clsDtDISCOUNTTYPE
							daTable.Fill(dtTable)
							' Only the first matching row is kept. Nothing is returned when no row
							' matches, and further matches are dropped in server order.
							If dtTable.Rows.Count > 0 Then drLocal = dtTable.Rows(0)
						End Using
					End Using
				End Using
			Catch Ex As Threading.ThreadAbortException
				objTrace.Exception(Ex)
				Throw
			Catch Ex As Exception
				objTrace.Exception(Ex)
				Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataRow: Error retrieving data from table ""DISCOUNTTYPE"": " & Ex.Message, Ex)
			End Try
			Return drLocal
		End Using
	End Function

	''' <summary>
	''' The row-returning counterpart of GetRecordLike: string values use LIKE, other values use
	''' "=", and only the first matching row is returned.
	''' </summary>
	Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrDISCOUNTTYPE
		Using objTrace As New TraceObject
			Dim drLocal As clsDrDISCOUNTTYPE = Nothing
			Try
				Dim strSQL As String
				Dim prmCurParam As SqlParameter
				Dim lstParams As New Generic.List(Of String)
				strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"
				For Each prmCurParam In aspParams
					If Not prmCurParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & prmCurParam.ParameterName)
					' With LIKE, a value such as "%" matches every non-null string in that column,
					' so the first row of those is returned.
					If TypeOf (prmCurParam.Value) Is String Then
						lstParams.Add("[" & prmCurParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & prmCurParam.ParameterName)
					Else
						lstParams.Add("[" & prmCurParam.ParameterName.Trim(New Char() {"@"}) & "] = " & prmCurParam.ParameterName)
					End If
				Next
				If lstParams.Count > 0 Then
					strSQL &= " WHERE " & Join(lstParams.ToArray(), " AND ")
				End If
				Using cmdSelect As New SqlCommand(strSQL, scConnection)
					cmdSelect.CommandTimeout = 5
					cmdSelect.Parameters.AddRange(aspParams)
					Using daTable As New SqlDataAdapter(cmdSelect)
						Using dtTable As New clsDtDISCOUNTTYPE
							daTable.Fill(dtTable)
							If dtTable.Rows.Count > 0 Then drLocal = dtTable.Rows(0)
						End Using
					End Using
				End Using
			Catch Ex As Threading.ThreadAbortException
				objTrace.Exception(Ex)
				Throw
			Catch Ex As Exception
				objTrace.Exception(Ex)
				Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataRow: Error retrieving data from table ""DISCOUNTTYPE"": " & Ex.Message, Ex)
			End Try
			Return drLocal
		End Using
	End Function

    ''' <summary>
    ''' Fetches the row with the given ID over the caller's connection and returns Nothing when no
    ''' row has that ID.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal lngfldDiscountTypeID As Long) As clsDrDISCOUNTTYPE
        Using objTrace As New TraceObject
            Dim drLocal As clsDrDISCOUNTTYPE = Nothing
            Try
                Dim strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE] WHERE [fldDiscountTypeID] = @fldDiscountTypeID"
                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 5
                    ' The ID is passed as a parameter, not concatenated, so only its bigint value
                    ' reaches the server.
                    cmdSelect.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)
                    Using daTable As New SqlDataAdapter(cmdSelect)
                        Using dtTable As New clsDtDISCOUNTTYPE
                            daTable.Fill(dtTable)
                            If dtTable.Rows.Count > 0 Then drLocal = dtTable.Rows(0)
                        End Using
                    End Using
                End Using
            Catch Ex As Threading.ThreadAbortException
                objTrace.Exception(Ex)
                Throw
            Catch Ex As Exception
                objTrace.Exception(Ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataRow: Error retrieving data from table ""DISCOUNTTYPE"": " & Ex.Message, Ex)
            End Try
            Return drLocal
        End Using
    End Function

    ''' <summary>
    ''' Loads the entire table into a new typed table over the caller's connection. An empty source
    ''' gives an empty table, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtDISCOUNTTYPE
        Using objTrace As New TraceObject
            Dim dtLocal As clsDtDISCOUNTTYPE
            Try
                Dim strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE]"
                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 5
                    Using daTable As New SqlDataAdapter(cmdSelect)
                        dtLocal = New clsDtDISCOUNTTYPE
                        ' The typed table's columns define where the four selected columns go.
                        ' Fill adds the rows without changing the connection's original open or
                        ' closed state.
                        daTable.Fill(dtLocal)
                    End Using
                End Using
            Catch Ex As Threading.ThreadAbortException
                objTrace.Exception(Ex)
                Throw
            Catch Ex As Exception
                objTrace.Exception(Ex)
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataTable: Error retrieving data from table ""DISCOUNTTYPE"": " & Ex.Message, Ex)
            End Try
            Return dtLocal
        End Using
    End Function

    ''' <summary>
    ''' The same as GetDataTable, with rows ordered by the validated strOrderBy. Here the sort text
    ''' comes before the connection argument.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtDISCOUNTTYPE
        Using objTrace As New TraceObject
            Dim dtLocal As clsDtDISCOUNTTYPE
            Try
                ' CheckedOrderBy runs while the SQL string is built inside the Try, so a rejected
                ' sort order reaches the caller wrapped with the GetDataTable label.
                Dim strSQL As String = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage] FROM [DISCOUNTTYPE] ORDER BY " & CheckedOrderBy(strOrderBy)
                Using cmdSelect As New SqlCommand(strSQL, scConnection)
                    cmdSelect.CommandTimeout = 5
                    Using daTable As New SqlDataAdapter(cmdSelect)
                        dtLocal = New clsDtDISCOUNTTYPE
                        daTable.Fill(dtLocal)
                    End Using
                End Using
            Catch Ex As Threading.ThreadAbortException
                objTrace.Exception(Ex)
                Throw
            Catch Ex As Exception
                objTrace.Exception(Ex)
                ' This label is shared with GetDataTable, so the message alone does not tell the
                ' two methods apart, although the inner exception does.
                Throw New ApplicationException("clsDbDISCOUNTTYPE.GetDataTable: Error retrieving data from table ""DISCOUNTTYPE"": " & Ex.Message, Ex)
            End Try
            Return dtLocal
        End Using
    End Function
End Class

' Reads rows of the ProductType table into typed containers: a single clsDrProductType row, a
' clsDtProductType table, or a clsDsProductType data set, each selecting the same six columns.
' Each retrieval method builds its SQL text, runs it through a SqlCommand with a 60-second timeout
' and a SqlDataAdapter, and returns what Fill loaded. Filtered variants turn each SqlParameter
' name into a column test joined with AND, and the Like variants use LIKE for string values. Sort
' variants pass the caller's ORDER BY text through CheckedOrderBy before appending it, so only the
' listed column names with ASC or DESC reach the query. Each retrieval method logs a failure on
' its trace object; a thread abort is rethrown unchanged, and anything else is wrapped in
' ApplicationException with the original as inner exception.
Partial Public NotInheritable Class clsDbProductType

	#Region " Transaction Retrieval Methods "


	''' <summary>
	''' Returns the first row whose fldProductTypeID equals the given value, or Nothing when no row
	''' matches; the ID travels as a parameter, so its value never becomes SQL text.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection,
									  ByVal intfldProductTypeID As Integer) As clsDrProductType
		Using oTrace_ As New TraceObject

			' Starts as Nothing so that an empty result falls through to the Return and tells the
			' caller the ID was not found.
			Dim drProductType As clsDrProductType = Nothing
			Try
				Dim strSql As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType] WHERE [fldProductTypeID] = @fldProductTypeID"
				Using cmdQuery As New SqlClient.SqlCommand(strSql, scConnection)
					' Sixty seconds, the timeout every query in this class sets, in place of the
					' provider's 30-second default.
					cmdQuery.CommandTimeout = 60
					' AddWithValue infers the SQL type from the Integer argument, so the parameter
					' goes out as an int.
					cmdQuery.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
					Using daQuery As New SqlClient.SqlDataAdapter(cmdQuery)
						Using dtProductType As New clsDtProductType
							' Fill opens scConnection if it is closed and closes it again
							' afterwards; a connection that was already open is left open.
							daQuery.Fill(dtProductType)
							If dtProductType.Rows.Count > 0 Then
								' When several rows share the ID, only the first row the server
								' returns is kept.
								drProductType = dtProductType.Rows(0)
							End If
						End Using
					End Using
				End Using
			Catch thr As Threading.ThreadAbortException
				' A thread abort is logged and rethrown as is, so it is not hidden inside an
				' ApplicationException.
				oTrace_.Exception(thr)
				Throw
			Catch ex As Exception
				oTrace_.Exception(ex)
				' Any other failure, such as a SQL error or a timeout, is wrapped with the method
				' and table name, while the original stays reachable through InnerException.
				Throw New ApplicationException("clsDbProductType.GetDataRow: Error retrieving data from table ""ProductType"": " _
									& ex.Message, ex)
			End Try
            ' Outside the Try, so it runs only when the query succeeded; an unmatched ID returns
            ' Nothing rather than raising an exception.
            Return drProductType
		End Using
	End Function

	''' <summary>
	''' Returns every row of ProductType in whatever order the server produces, since no ORDER BY is
	''' added; an empty table gives an empty clsDtProductType, not Nothing.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection) As clsDtProductType
		Using oTrace_ As New TraceObject

			Dim dtProductType As clsDtProductType
			Try
				Dim strSql As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
				Using cmdQuery As New SqlClient.SqlCommand(strSql, scConnection)
					cmdQuery.CommandTimeout = 60
					Using daQuery As New SqlClient.SqlDataAdapter(cmdQuery)
						' Created inside the Using blocks but not disposed by them, because the
						' filled table is the return value and is handed to the caller.
						dtProductType = New clsDtProductType
						daQuery.Fill(dtProductType)
					End Using
				End Using
			Catch thr As Threading.ThreadAbortException
				oTrace_.Exception(thr)
				Throw
			Catch ex As Exception
				oTrace_.Exception(ex)
				Throw New ApplicationException("clsDbProductType.GetDataTable: Error retrieving data from table ""ProductType"": " _
									& ex.Message, ex)
			End Try
            Return dtProductType
		End Using
	End Function

	''' <summary>
	''' Unfiltered query plus the caller's sort text; CheckedOrderBy throws ArgumentException for
	''' anything it refuses, and because that happens inside the Try, the caller receives it wrapped
	''' in ApplicationException.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection) As clsDtProductType
		Using oTrace_ As New TraceObject

			Dim dtProductType As clsDtProductType
			Try
				' The validated text is appended unchanged, so "fldProductTypeOrder DESC,
				' fldProductTypeDescription" yields ORDER BY fldProductTypeOrder DESC,
				' fldProductTypeDescription.
				Dim strSql As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType] ORDER BY " & CheckedOrderBy(strOrderBy)
				Using cmdQuery As New SqlClient.SqlCommand(strSql, scConnection)
					cmdQuery.CommandTimeout = 60
					Using daQuery As New SqlClient.SqlDataAdapter(cmdQuery)
						dtProductType = New clsDtProductType
						daQuery.Fill(dtProductType)
					End Using
				End Using
			Catch thr As Threading.ThreadAbortException
				oTrace_.Exception(thr)
				Throw
			Catch ex As Exception
				oTrace_.Exception(ex)
				Throw New ApplicationException("clsDbProductType.GetDataTable: Error retrieving data from table ""ProductType"": " _
									& ex.Message, ex)
			End Try
            Return dtProductType
		End Using
	End Function

	''' <summary>
	''' Filters by equality on any number of columns, using each parameter's name without its
	''' leading @ as the column name.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtProductType
		Using oTrace_ As New TraceObject

			Dim dtProductType As clsDtProductType
			Try
				' Holds one condition per parameter, so they can be joined with AND after the
				' loop.
				Dim asCriteria As New List(Of String)
				Dim strSql As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
				For Each spParam As SqlClient.SqlParameter In aspParams
					' The leading @ is required because the same name also serves as the SQL
					' placeholder; a name without it stops the method before any query is sent.
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' Trim removes @ from both ends of the name, so @fldProductTypeActive produces
					' the condition [fldProductTypeActive] = @fldProductTypeActive.
					asCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				' With the parameters @fldProductTypeActive and @fldProductTypeIsSubOp, the query
				' ends WHERE [fldProductTypeActive] = @fldProductTypeActive AND
				' [fldProductTypeIsSubOp] = @fldProductTypeIsSubOp; with none, no WHERE is added
				' and every row comes back.
				If asCriteria.Count > 0 Then strSql &= " WHERE " & Join(asCriteria.ToArray, " AND ")
				Using cmdQuery As New SqlClient.SqlCommand(strSql, scConnection)
					cmdQuery.CommandTimeout = 60
					' The same parameter objects whose names built the conditions supply the
					' values, so each placeholder has a matching parameter.
					cmdQuery.Parameters.AddRange(aspParams)
					Using daQuery As New SqlClient.SqlDataAdapter(cmdQuery)
						dtProductType = New clsDtProductType
						daQuery.Fill(dtProductType)
					End Using
				End Using
			Catch thr As Threading.ThreadAbortException
				oTrace_.Exception(thr)
				Throw
			Catch ex As Exception
				oTrace_.Exception(ex)
				Throw New ApplicationException("clsDbProductType.GetDataTable: Error retrieving data from table ""ProductType"": " _
									& ex.Message, ex)
			End Try
            Return dtProductType
		End Using
	End Function

	''' <summary>
	''' Combines the equality filter of the parameter overload with a sort validated by
	''' CheckedOrderBy.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtProductType
		Using oTrace_ As New TraceObject

			Dim dtProductType As clsDtProductType
			Try
				Dim asCriteria As New List(Of String)
				Dim strSql As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
				For Each spParam As SqlClient.SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					asCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If asCriteria.Count > 0 Then strSql &= " WHERE " & Join(asCriteria.ToArray, " AND ")
				' Appended after the WHERE clause, as SQL requires; the sort text is validated
				' even when no parameters were given, so an empty sort text still fails.
				strSql &= " ORDER BY " & CheckedOrderBy(strOrderBy)
				Using cmdQuery As New SqlClient.SqlCommand(strSql, scConnection)
					cmdQuery.CommandTimeout = 60
					cmdQuery.Parameters.AddRange(aspParams)
					Using daQuery As New SqlClient.SqlDataAdapter(cmdQuery)
						dtProductType = New clsDtProductType
						daQuery.Fill(dtProductType)
					End Using
				End Using
			Catch thr As Threading.ThreadAbortException
				oTrace_.Exception(thr)
				Throw
			Catch ex As Exception
				oTrace_.Exception(ex)
				Throw New ApplicationException("clsDbProductType.GetDataTable: Error retrieving data from table ""ProductType"": " _
									& ex.Message, ex)
			End Try
            Return dtProductType
		End Using
	End Function

	''' <summary>
	''' Works like the equality-filtered GetDataTable, except that string values are compared with
	''' LIKE, so the caller supplies any wildcards; a string without wildcards behaves like an exact
	''' match.
	''' </summary>
	Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtProductType
		Using oTrace_ As New TraceObject

			Dim dtProductType As clsDtProductType
			Try
				Dim asCriteria As New List(Of String)
				Dim strSql As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
				For Each spParam As SqlClient.SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' The test is on the runtime type of Value: any String uses LIKE, while
					' numbers, Booleans and DBNull.Value use =.
					If TypeOf spParam.Value Is String Then
						' For @fldProductTypeDescription with the value "%Pipe%", the condition is
						' [fldProductTypeDescription] LIKE @fldProductTypeDescription and matches
						' any description containing Pipe.
						asCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						asCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If asCriteria.Count > 0 Then strSql &= " WHERE " & Join(asCriteria.ToArray, " AND ")
				Using cmdQuery As New SqlClient.SqlCommand(strSql, scConnection)
					cmdQuery.CommandTimeout = 60
					cmdQuery.Parameters.AddRange(aspParams)
					Using daQuery As New SqlClient.SqlDataAdapter(cmdQuery)
						dtProductType = New clsDtProductType
						daQuery.Fill(dtProductType)
					End Using
				End Using
			Catch thr As Threading.ThreadAbortException
				oTrace_.Exception(thr)
				Throw
			Catch ex As Exception
				oTrace_.Exception(ex)
				Throw New ApplicationException("clsDbProductType.GetDataTable: Error retrieving data from table ""ProductType"": " _
									& ex.Message, ex)
			End Try
            Return dtProductType
		End Using
	End Function

	''' <summary>
	''' The LIKE filter of GetDataTableLike followed by a sort validated through CheckedOrderBy.
	''' </summary>
	Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtProductType
		Using oTrace_ As New TraceObject

			Dim dtProductType As clsDtProductType
			Try
				Dim asCriteria As New List(Of String)
				Dim strSql As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
				For Each spParam As SqlClient.SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf spParam.Value Is String Then
						asCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						asCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If asCriteria.Count > 0 Then strSql &= " WHERE " & Join(asCriteria.ToArray, " AND ")
				' Comes last so that it follows the WHERE clause; malformed sort text fails here,
				' before the command is built.
				strSql &= " ORDER BY " & CheckedOrderBy(strOrderBy)
				Using cmdQuery As New SqlClient.SqlCommand(strSql, scConnection)
					cmdQuery.CommandTimeout = 60
					cmdQuery.Parameters.AddRange(aspParams)
					Using daQuery As New SqlClient.SqlDataAdapter(cmdQuery)
						dtProductType = New clsDtProductType
						daQuery.Fill(dtProductType)
					End Using
				End Using
			Catch thr As Threading.ThreadAbortException
				oTrace_.Exception(thr)
				Throw
			Catch ex As Exception
				oTrace_.Exception(ex)
				Throw New ApplicationException("clsDbProductType.GetDataTable: Error retrieving data from table ""ProductType"": " _
									& ex.Message, ex)
			End Try
            Return dtProductType
		End Using
	End Function


	''' <summary>
	''' Returns the rows with the given ID as a table, so an unmatched ID yields an empty table
	''' rather than the Nothing that GetDataRow returns.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal intfldProductTypeID As Integer) As clsDtProductType
		Using oTrace_ As New TraceObject

			Dim dtProductType As clsDtProductType
			Try
				Dim strSql As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType] WHERE [fldProductTypeID] = @fldProductTypeID"
				Using cmdQuery As New SqlClient.SqlCommand(strSql, scConnection)
					cmdQuery.CommandTimeout = 60
					cmdQuery.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
					Using daQuery As New SqlClient.SqlDataAdapter(cmdQuery)
						dtProductType = New clsDtProductType
						daQuery.Fill(dtProductType)
					End Using
				End Using
			Catch thr As Threading.ThreadAbortException
				oTrace_.Exception(thr)
				Throw
			Catch ex As Exception
				oTrace_.Exception(ex)
				Throw New ApplicationException("clsDbProductType.GetDataTable: Error retrieving data from table ""ProductType"": " _
									& ex.Message, ex)
			End Try
            Return dtProductType
		End Using
	End Function

	''' <summary>
	''' The ID filter is fixed in the SQL text, and the validated sort follows it in the same
	''' string.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal intfldProductTypeID As Integer) As clsDtProductType
		Using oTrace_ As New TraceObject

			Dim dtProductType As clsDtProductType
			Try
				Dim strSql As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType] WHERE [fldProductTypeID] = @fldProductTypeID ORDER BY " & CheckedOrderBy(strOrderBy)
				Using cmdQuery As New SqlClient.SqlCommand(strSql, scConnection)
					cmdQuery.CommandTimeout = 60
					cmdQuery.Parameters.AddWithValue("@fldProductTypeID", intfldProductTypeID)
					Using daQuery As New SqlClient.SqlDataAdapter(cmdQuery)
						dtProductType = New clsDtProductType
						daQuery.Fill(dtProductType)
					End Using
				End Using
			Catch thr As Threading.ThreadAbortException
				oTrace_.Exception(thr)
				Throw
			Catch ex As Exception
				oTrace_.Exception(ex)
				Throw New ApplicationException("clsDbProductType.GetDataTable: Error retrieving data from table ""ProductType"": " _
									& ex.Message, ex)
			End Try
            Return dtProductType
		End Using
	End Function


#End Region

#Region " Dataset Retrieval Methods "

	''' <summary>
	''' Fills a clsDsProductType instead of a table; the query is otherwise the same as the
	''' unfiltered GetDataTable.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection) As clsDsProductType
		Using oTrace_ As New TraceObject

			Dim dsProductType As clsDsProductType
			Try
				Dim strSql As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
				Using cmdQuery As New SqlClient.SqlCommand(strSql, scConnection)
					cmdQuery.CommandTimeout = 60
					Using daQuery As New SqlClient.SqlDataAdapter(cmdQuery)
						dsProductType = New clsDsProductType
						' The source table name "ProductType" puts the rows into the data set's
						' table of that name rather than into a table with a default name.
						daQuery.Fill(dsProductType, "ProductType")
					End Using
				End Using
			Catch thr As Threading.ThreadAbortException
				oTrace_.Exception(thr)
				Throw
			Catch ex As Exception
				oTrace_.Exception(ex)
				Throw New ApplicationException("clsDbProductType.GetDataSet: Error retrieving data from table ""ProductType"": " _
									& ex.Message, ex)
			End Try
            Return dsProductType
		End Using
	End Function

	''' <summary>
	''' Data set counterpart of the unfiltered GetDataTableSort, with the same CheckedOrderBy
	''' validation.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection) As clsDsProductType
		Using oTrace_ As New TraceObject

			Dim dsProductType As clsDsProductType
			Try
				Dim strSql As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType] ORDER BY " & CheckedOrderBy(strOrderBy)
				Using cmdQuery As New SqlClient.SqlCommand(strSql, scConnection)
					cmdQuery.CommandTimeout = 60
					Using daQuery As New SqlClient.SqlDataAdapter(cmdQuery)
						dsProductType = New clsDsProductType
						daQuery.Fill(dsProductType, "ProductType")
					End Using
				End Using
			Catch thr As Threading.ThreadAbortException
				oTrace_.Exception(thr)
				Throw
			Catch ex As Exception
				oTrace_.Exception(ex)
				Throw New ApplicationException("clsDbProductType.GetDataSet: Error retrieving data from table ""ProductType"": " _
									& ex.Message, ex)
			End Try
            Return dsProductType
		End Using
	End Function

	''' <summary>
	''' Data set counterpart of the equality-filtered GetDataTable; passing no parameters means no
	''' WHERE clause and all rows.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductType
		Using oTrace_ As New TraceObject

			Dim dsProductType As clsDsProductType
			Try
				Dim asCriteria As New List(Of String)
				Dim strSql As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
				For Each spParam As SqlClient.SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					asCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If asCriteria.Count > 0 Then strSql &= " WHERE " & Join(asCriteria.ToArray, " AND ")
				Using cmdQuery As New SqlClient.SqlCommand(strSql, scConnection)
					cmdQuery.CommandTimeout = 60
					cmdQuery.Parameters.AddRange(aspParams)
					Using daQuery As New SqlClient.SqlDataAdapter(cmdQuery)
						dsProductType = New clsDsProductType
						daQuery.Fill(dsProductType, "ProductType")
					End Using
				End Using
			Catch thr As Threading.ThreadAbortException
				oTrace_.Exception(thr)
				Throw
			Catch ex As Exception
				oTrace_.Exception(ex)
				Throw New ApplicationException("clsDbProductType.GetDataSet: Error retrieving data from table ""ProductType"": " _
									& ex.Message, ex)
			End Try
            Return dsProductType
		End Using
	End Function

	''' <summary>
	''' Equality filter plus validated sort, filling the data set; the WHERE clause is built first
	''' and ORDER BY is appended after it.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductType
		Using oTrace_ As New TraceObject

			Dim dsProductType As clsDsProductType
			Try
				Dim asCriteria As New List(Of String)
				Dim strSql As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
				For Each spParam As SqlClient.SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					asCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If asCriteria.Count > 0 Then strSql &= " WHERE " & Join(asCriteria.ToArray, " AND ")
				strSql &= " ORDER BY " & CheckedOrderBy(strOrderBy)
				Using cmdQuery As New SqlClient.SqlCommand(strSql, scConnection)
					cmdQuery.CommandTimeout = 60
					cmdQuery.Parameters.AddRange(aspParams)
					Using daQuery As New SqlClient.SqlDataAdapter(cmdQuery)
						dsProductType = New clsDsProductType
						daQuery.Fill(dsProductType, "ProductType")
					End Using
				End Using
			Catch thr As Threading.ThreadAbortException
				oTrace_.Exception(thr)
				Throw
			Catch ex As Exception
				oTrace_.Exception(ex)
				Throw New ApplicationException("clsDbProductType.GetDataSet: Error retrieving data from table ""ProductType"": " _
									& ex.Message, ex)
			End Try
            Return dsProductType
		End Using
	End Function

	''' <summary>
	''' Data set counterpart of GetDataTableLike: string-valued parameters use LIKE and all others
	''' use =.
	''' </summary>
	Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsProductType
		Using oTrace_ As New TraceObject

			Dim dsProductType As clsDsProductType
			Try
				Dim asCriteria As New List(Of String)
				Dim strSql As String = "SELECT [fldProductTypeID], [fldProductTypeDescription], [fldProductTypeActive], [fldProductTypeOrder], [fldProductTypeIsSubOp], [ProductExoGroupID] FROM [ProductType]"
				For Each spParam As SqlClient.SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf spParam.Value Is String Then
						asCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						asCriteria.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If asCriteria.Count > 0 Then strSql &= " WHERE " & Join(asCriteria.ToArray, " AND ")
				Using cmdQuery As New SqlClient.SqlCommand(strSql, scConnection)
					cmdQuery.CommandTimeout = 60
					cmdQuery.Parameters.AddRange(aspParams)
					Using daQuery As New SqlClient.SqlDataAdapter(cmdQuery)
						dsProductType = New clsDsProductType
						daQuery.Fill(dsProductType, "ProductType")
					End Using
				End Using
			Catch thr As Threading.ThreadAbortException
				oTrace_.Exception(thr)
				Throw
			Catch ex As Exception
				oTrace_.Exception(ex)
				Throw New ApplicationException("clsDbProductType.GetDataSet: Error retrieving data from table ""ProductType"": " _
									& ex.Message, ex)
			End Try
            Return dsProductType
		End Using
	End Function

#End Region

	''' <summary>
	''' Checks every comma-separated sort term and throws ArgumentException at the first bad one;
	''' only when all terms pass does it return the caller's text for the callers to concatenate
	''' into ORDER BY.
	''' </summary>
	Private Shared Function CheckedOrderBy(ByVal strOrderBy As String) As String
		' The only column names accepted, the same six that every query here selects.
		Dim astrColumns() As String = {"fldProductTypeID", "fldProductTypeDescription", "fldProductTypeActive", "fldProductTypeOrder", "fldProductTypeIsSubOp", "ProductExoGroupID"}
		' Terms are split on commas, so "fldProductTypeOrder, fldProductTypeID DESC" is checked as
		' two terms; a Nothing argument fails here with NullReferenceException.
		For Each strTerm As String In strOrderBy.Split(","c)
			' Splitting on space, tab, CR and LF with empty entries removed lets extra whitespace
			' through, leaving a column name and at most one direction word.
			Dim astrParts() As String = strTerm.Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
			' An empty term, as from an empty string or a trailing comma in "fldProductTypeID,",
			' gives zero parts and is refused, as is a three-word term such as "fldProductTypeID
			' DESC x".
			If astrParts.Length < 1 OrElse astrParts.Length > 2 Then Throw New ArgumentException("Invalid sort term: " & strTerm)
			Dim strColumn As String = astrParts(0)
			' Everything before the last dot is treated as a table prefix, so
			' [ProductType].[fldProductTypeOrder] splits into [ProductType] and
			' [fldProductTypeOrder].
			Dim intDot As Integer = strColumn.LastIndexOf("."c)
			If intDot >= 0 Then
				Dim strTable As String = strColumn.Substring(0, intDot)
				' The prefix must be ProductType, with or without brackets, in any case; any other
				' prefix, including a schema-qualified one such as dbo.ProductType, is refused.
				If Not (String.Equals(strTable, "ProductType", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(strTable, "[ProductType]", StringComparison.OrdinalIgnoreCase)) Then Throw New ArgumentException("Invalid sort term: " & strTerm)
				strColumn = strColumn.Substring(intDot + 1)
			End If
			' Removes one pair of surrounding brackets; the length test keeps "[]" intact, so it
			' then fails the name check, while "[fldProductTypeID]" becomes fldProductTypeID.
			If strColumn.Length > 2 AndAlso strColumn.StartsWith("[") AndAlso strColumn.EndsWith("]") Then strColumn = strColumn.Substring(1, strColumn.Length - 2)
			Dim strName As String = strColumn
			' The name is compared without regard to case, so fldproducttypeid is accepted and
			' reaches the SQL in the caller's spelling.
			If Not Array.Exists(astrColumns, Function(s) String.Equals(s, strName, StringComparison.OrdinalIgnoreCase)) Then Throw New ArgumentException("Invalid sort column: " & strTerm)
			' An optional second word must be ASC or DESC in any case, so "fldProductTypeID down"
			' is refused.
			If astrParts.Length = 2 AndAlso Not (String.Equals(astrParts(1), "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(astrParts(1), "DESC", StringComparison.OrdinalIgnoreCase)) Then Throw New ArgumentException("Invalid sort direction: " & strTerm)
		Next
		' Returns the input itself, not a rebuilt string, so accepted spacing, case, brackets and
		' table prefix reach the query exactly as given.
		Return strOrderBy
	End Function

End Class

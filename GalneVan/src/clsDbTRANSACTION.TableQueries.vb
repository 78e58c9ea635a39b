' Reads rows of the TRANSACTION table into clsDtTRANSACTION or clsDsTRANSACTION results, with one
' method for each combination of filter style and sort. Every method selects the same fixed column
' list. It may add a WHERE clause built from caller parameters and an ORDER BY taken verbatim from
' the caller, then opens a new connection from g_strConnectionString, runs the command with a
' five-second timeout and fills the result through a SqlDataAdapter. Parameter filters take each
' column name from the parameter name with its '@' stripped, so parameter names must equal column
' names. Failures go to the method's trace object and are rethrown, with all but a thread abort
' wrapped in an ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbTRANSACTION

#Region "Multiple Row Criteria Sort"
	''' <summary>
	''' Filters on equality with each parameter and sorts by strOrderBy. With no parameters it
	''' returns every row in the requested order. An overload below takes a Long ID instead, and a
	''' call whose second argument is a Long binds there rather than here.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtTRANSACTION
		' The trace object spans the whole call and is disposed on every exit path, including both
		' rethrows at the end.
		Using clsTrace As New modPerformance.TraceObject
			Try
				Dim aspParam As System.Data.SqlClient.SqlParameter

				Dim strWhere As New List(Of String)
				Dim strSQL As String = "" & _
			  "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
			  "[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], " & _
			  "[fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], " & _
			  "[fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], " & _
			  "[fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], " & _
			  "[fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], " & _
			  "[fldTransactionCustomer], [fldExternalSerial] " & _
			  "FROM [TRANSACTION]"
				' Each parameter must start with '@'. The check runs before any connection is
				' opened, but the ApplicationException it throws is caught by the general Catch
				' below and wrapped a second time.
				For Each aspParam In aspParams
					If Not (aspParam.ParameterName.StartsWith("@")) Then
						Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					' Trim strips '@' from both ends, so "@fldProductCode" produces the clause
					' "[fldProductCode] = @fldProductCode". A parameter whose name matches no
					' column makes the server reject the query.
					strWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
				Next
				' An empty parameter array leaves out the WHERE clause, so the query covers the
				' whole table.
				If strWhere.Count > 0 Then
					' Clauses are joined with AND, so a row must satisfy every parameter; two
					' parameters give "WHERE [a] = @a AND [b] = @b".
					strSQL = strSQL & " WHERE " & Join(strWhere.ToArray, " AND ")
				End If
				' strOrderBy goes in as raw SQL text after any WHERE, for example
				' "[fldTransactionDateTime] DESC". An empty string leaves a bare "ORDER BY", which
				' fails when the command runs.
				strSQL = strSQL & " ORDER BY " & strOrderBy
				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						' A query running longer than five seconds raises a SqlException, which
						' reaches the caller wrapped by the general Catch.
						sqlCommand.CommandTimeout = 5
						' The parameter objects that named the WHERE clauses are attached here, so
						' the names in the text and in the collection match. A SqlParameter can
						' belong to only one parameter collection at a time, so callers should
						' pass new instances on each call.
						sqlCommand.Parameters.AddRange(aspParams)
						Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
							GetDataTableSort = New clsDtTRANSACTION
							' Assigning to the function name sets the return value. If Fill
							' throws, the method leaves through the Catch and returns nothing.
							sqlDataAdapter.Fill(GetDataTableSort)
						End Using
					End Using
					sqlConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				clsTrace.Exception(ex)
				' A bare Throw passes the abort on unchanged, keeping its stack trace, instead of
				' wrapping it like other errors.
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				' Any other failure, including the '@' check above, is wrapped with the original
				' kept as InnerException, so callers can still reach the underlying SqlException.
				Throw New System.ApplicationException("clsDbTRANSACTION.GetDataTable: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
			End Try
		End Using

	End Function

#End Region
#Region "Multiple Row Criteria Like"

	''' <summary>
	''' Same as the equality filter, but string values are matched with LIKE. No ordering is
	''' applied, so rows come back in whatever order the server returns them.
	''' </summary>
	Friend Shared Function GetDataTableLike( _
	   ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtTRANSACTION
		Using clsTrace As New modPerformance.TraceObject
			Try
				Dim aspParam As System.Data.SqlClient.SqlParameter

				Dim strWhere As New List(Of String)
				Dim strSQL As String = "" & _
			  "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
			  "[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], " & _
			  "[fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], " & _
			  "[fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], " & _
			  "[fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], " & _
			  "[fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], " & _
			  "[fldTransactionCustomer], [fldExternalSerial] " & _
			  "FROM [TRANSACTION]"
				For Each aspParam In aspParams
					If Not (aspParam.ParameterName.StartsWith("@")) Then
						Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					' The operator is chosen per parameter from the runtime type of its Value. A
					' String gets LIKE; anything else, including numbers, dates, Nothing and
					' DBNull.Value, gets "=". Wildcards must be inside the value: "AB%" matches
					' codes starting with AB, while "AB" with no wildcard matches only that text.
					If TypeOf aspParam.Value Is String Then
						strWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
					Else
						' DBNull.Value takes this branch, and under SQL Server's default
						' ANSI_NULLS setting an equality test against NULL matches no rows.
						strWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
					End If
				Next
				If strWhere.Count > 0 Then
					' For example, "@fldProductCode" = "AB%" and "@fldTransactionStateID" = 2
					' produce " WHERE [fldProductCode] LIKE @fldProductCode AND
					' [fldTransactionStateID] = @fldTransactionStateID".
					strSQL = strSQL & " WHERE " & Join(strWhere.ToArray, " AND ")
				End If
				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 5
						' Attaching the caller's parameters supplies the values for the names used
						' in the generated clauses; nothing is bound by position.
						sqlCommand.Parameters.AddRange(aspParams)
						Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
							GetDataTableLike = New clsDtTRANSACTION
							sqlDataAdapter.Fill(GetDataTableLike)
						End Using
					End Using
					sqlConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				clsTrace.Exception(ex)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New System.ApplicationException("clsDbTRANSACTION.GetDataTable: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
			End Try
		End Using

	End Function

#End Region
#Region "Multiple Row Criteria Like Sort"

	''' <summary>
	''' Builds the LIKE/equality criteria exactly as GetDataTableLike does, then appends the
	''' caller's ORDER BY.
	''' </summary>
	Friend Shared Function GetDataTableLikeSort( _
	   ByVal strOrderBy As String, _
	   ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtTRANSACTION
		Using clsTrace As New modPerformance.TraceObject
			Try
				Dim aspParam As System.Data.SqlClient.SqlParameter

				Dim strWhere As New List(Of String)
				Dim strSQL As String = "" & _
			  "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
			  "[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], " & _
			  "[fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], " & _
			  "[fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], " & _
			  "[fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], " & _
			  "[fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], " & _
			  "[fldTransactionCustomer], [fldExternalSerial] " & _
			  "FROM [TRANSACTION]"
				For Each aspParam In aspParams
					If Not (aspParam.ParameterName.StartsWith("@")) Then
						Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					' A String value selects LIKE and any other value selects "=", so a numeric
					' column passed as a string is compared with LIKE as well.
					If TypeOf aspParam.Value Is String Then
						strWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
					Else
						strWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
					End If
				Next
				If strWhere.Count > 0 Then
					strSQL = strSQL & " WHERE " & Join(strWhere.ToArray, " AND ")
				End If
				' T-SQL requires ORDER BY after WHERE, which is why the sort is appended only
				' after the criteria are joined.
				strSQL = strSQL & " ORDER BY " & strOrderBy
				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 5
						sqlCommand.Parameters.AddRange(aspParams)
						Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
							GetDataTableLikeSort = New clsDtTRANSACTION
							' The table is created only once the connection and command exist, so
							' a failure to open the connection means no result object is ever
							' built.
							sqlDataAdapter.Fill(GetDataTableLikeSort)
						End Using
					End Using
					sqlConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				clsTrace.Exception(ex)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New System.ApplicationException("clsDbTRANSACTION.GetDataTable: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
			End Try
		End Using

	End Function

#End Region
#Region "Single Row Criteria"

	''' <summary>
	''' Looks up rows by fldTransactionID using one fixed parameter, so no name check is needed. The
	''' result holds every row with that ID, or no rows if the ID is absent.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal lngfldTransactionID As Long) As clsDtTRANSACTION
		Using clsTrace As New modPerformance.TraceObject
			Try
				Dim strSQL As String = "" & _
			  "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
			  "[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], " & _
			  "[fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], " & _
			  "[fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], " & _
			  "[fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], " & _
			  "[fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], " & _
			  "[fldTransactionCustomer], [fldExternalSerial] " & _
			  "FROM [TRANSACTION] WHERE [fldTransactionID] = @fldTransactionID"

				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 5
						' AddWithValue infers the SQL type from the Long argument, which gives a
						' bigint parameter.
						sqlCommand.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)
						Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
							GetDataTable = New clsDtTRANSACTION
							' Fill adds rows to the new result object; an unknown ID simply leaves
							' it empty rather than raising an error.
							sqlDataAdapter.Fill(GetDataTable)
						End Using
					End Using
					sqlConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				clsTrace.Exception(ex)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New System.ApplicationException("clsDbTRANSACTION.GetDataTable: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
			End Try
		End Using

	End Function

#End Region
#Region "Single Row Criteria Sort"

	''' <summary>
	''' The same single-ID lookup with strOrderBy appended, which only orders rows that share the
	''' ID.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal lngfldTransactionID As Long) As clsDtTRANSACTION
		Using clsTrace As New modPerformance.TraceObject
			Try
				Dim strSQL As String = "" & _
			  "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
			  "[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], " & _
			  "[fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], " & _
			  "[fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], " & _
			  "[fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], " & _
			  "[fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], " & _
			  "[fldTransactionCustomer], [fldExternalSerial] " & _
			  "FROM [TRANSACTION] WHERE [fldTransactionID] = @fldTransactionID" & _
			  " ORDER BY " & strOrderBy

				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 5
						sqlCommand.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)
						Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
							GetDataTableSort = New clsDtTRANSACTION
							sqlDataAdapter.Fill(GetDataTableSort)
						End Using
					End Using
					sqlConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				clsTrace.Exception(ex)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New System.ApplicationException("clsDbTRANSACTION.GetDataTable: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
			End Try
		End Using

	End Function

#End Region
#Region "All Rows"

	''' <summary>
	''' Loads the whole table into a new clsDsTRANSACTION with no filter or sort. A call with no
	''' arguments binds to this overload rather than the ParamArray one, which would build the same
	''' query anyway.
	''' </summary>
	Friend Shared Function GetDataSet() As clsDsTRANSACTION
		Using clsTrace As New modPerformance.TraceObject
			Try
				Dim strSQL As String = "" & _
			  "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
			  "[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], " & _
			  "[fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], " & _
			  "[fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], " & _
			  "[fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], " & _
			  "[fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], " & _
			  "[fldTransactionCustomer], [fldExternalSerial] " & _
			  "FROM [TRANSACTION]"

				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 5
						Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
							GetDataSet = New clsDsTRANSACTION
							' Fill(DataSet, String) puts the rows in the dataset table named
							' "TRANSACTION", so callers read them from that table name. The
							' adapter creates the table if the dataset lacks it.
							sqlDataAdapter.Fill(GetDataSet, "TRANSACTION")
						End Using
					End Using
					sqlConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				clsTrace.Exception(ex)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New System.ApplicationException("clsDbTRANSACTION.GetDataSet: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
			End Try
		End Using

	End Function

#End Region
#Region "All Rows Sort"

	''' <summary>
	''' Returns all rows ordered by strOrderBy as a clsDsTRANSACTION. The sort text is not checked
	''' here, so syntax errors only show when the command runs.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsTRANSACTION
		Using clsTrace As New modPerformance.TraceObject
			Try
				Dim strSQL As String = "" & _
			  "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
			  "[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], " & _
			  "[fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], " & _
			  "[fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], " & _
			  "[fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], " & _
			  "[fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], " & _
			  "[fldTransactionCustomer], [fldExternalSerial] " & _
			  "FROM [TRANSACTION]" & _
			  " ORDER BY " & strOrderBy

				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 5
						Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
							GetDataSetSort = New clsDsTRANSACTION
							' Rows land in the "TRANSACTION" table of the dataset in the order the
							' ORDER BY produced.
							sqlDataAdapter.Fill(GetDataSetSort, "TRANSACTION")
						End Using
					End Using
					sqlConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				clsTrace.Exception(ex)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				' Wrapped errors name GetDataSet, so a caller can tell dataset failures from table
				' failures only by this prefix.
				Throw New System.ApplicationException("clsDbTRANSACTION.GetDataSet: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
			End Try
		End Using

	End Function

#End Region
#Region "Multiple Row Criteria"

	''' <summary>
	''' Equality filter on each parameter; matching rows go into the "TRANSACTION" table of a new
	''' clsDsTRANSACTION.
	''' </summary>
	Friend Shared Function GetDataSet( _
	   ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsTRANSACTION
		Using clsTrace As New modPerformance.TraceObject
			Try
				Dim aspParam As System.Data.SqlClient.SqlParameter

				Dim strWhere As New List(Of String)
				Dim strSQL As String = "" & _
			  "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
			  "[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], " & _
			  "[fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], " & _
			  "[fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], " & _
			  "[fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], " & _
			  "[fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], " & _
			  "[fldTransactionCustomer], [fldExternalSerial] " & _
			  "FROM [TRANSACTION]"
				For Each aspParam In aspParams
					' The same '@' check as the table variants; it applies to every parameter
					' before any SQL runs.
					If Not (aspParam.ParameterName.StartsWith("@")) Then
						Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					' For example, "@fldBatchID" becomes "[fldBatchID] = @fldBatchID"; repeating a
					' parameter name produces a duplicate clause and a duplicate parameter.
					strWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
				Next
				If strWhere.Count > 0 Then
					strSQL = strSQL & " WHERE " & Join(strWhere.ToArray, " AND ")
				End If
				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 5
						' With an empty array, AddRange adds nothing and the command runs without
						' parameters.
						sqlCommand.Parameters.AddRange(aspParams)
						Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
							GetDataSet = New clsDsTRANSACTION
							sqlDataAdapter.Fill(GetDataSet, "TRANSACTION")
						End Using
					End Using
					sqlConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				clsTrace.Exception(ex)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New System.ApplicationException("clsDbTRANSACTION.GetDataSet: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
			End Try
		End Using

	End Function

#End Region
#Region "Multiple Row Criteria Sort"

	''' <summary>
	''' Dataset counterpart of the parameter version of GetDataTableSort: equality criteria, then
	''' the caller's ORDER BY, filled into the "TRANSACTION" table.
	''' </summary>
	Friend Shared Function GetDataSetSort( _
	   ByVal strOrderBy As String, _
	   ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsTRANSACTION
		Using clsTrace As New modPerformance.TraceObject
			Try
				Dim aspParam As System.Data.SqlClient.SqlParameter

				Dim strWhere As New List(Of String)
				Dim strSQL As String = "" & _
			  "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
			  "[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], " & _
			  "[fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], " & _
			  "[fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], " & _
			  "[fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], " & _
			  "[fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], " & _
			  "[fldTransactionCustomer], [fldExternalSerial] " & _
			  "FROM [TRANSACTION]"
				For Each aspParam In aspParams
					If Not (aspParam.ParameterName.StartsWith("@")) Then
						Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					strWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
				Next
				If strWhere.Count > 0 Then
					strSQL = strSQL & " WHERE " & Join(strWhere.ToArray, " AND ")
				End If
				' The sort always follows the joined criteria, or directly follows FROM when no
				' parameters were given.
				strSQL = strSQL & " ORDER BY " & strOrderBy
				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 5
						sqlCommand.Parameters.AddRange(aspParams)
						Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
							GetDataSetSort = New clsDsTRANSACTION
							sqlDataAdapter.Fill(GetDataSetSort, "TRANSACTION")
						End Using
					End Using
					sqlConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				clsTrace.Exception(ex)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New System.ApplicationException("clsDbTRANSACTION.GetDataSet: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
			End Try
		End Using

	End Function

#End Region
#Region "Multiple Row Criteria Like"

	''' <summary>
	''' Dataset counterpart of GetDataTableLike: String values are matched with LIKE and all others
	''' with "=". No sort is applied.
	''' </summary>
	Friend Shared Function GetDataSetLike( _
	   ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsTRANSACTION
		Using clsTrace As New modPerformance.TraceObject
			Try
				Dim aspParam As System.Data.SqlClient.SqlParameter

				Dim strWhere As New List(Of String)
				Dim strSQL As String = "" & _
			  "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], " & _
			  "[fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], " & _
			  "[fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], " & _
			  "[fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], " & _
			  "[fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], " & _
			  "[fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionTareWeight], [fldTransactionPrice], " & _
			  "[fldTransactionCustomer], [fldExternalSerial] " & _
			  "FROM [TRANSACTION]"
				For Each aspParam In aspParams
					If Not (aspParam.ParameterName.StartsWith("@")) Then
						Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					' As in the table variant, the choice depends on the Value at call time, so a
					' parameter whose Value is still unset gets "=".
					If TypeOf aspParam.Value Is String Then
						strWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
					Else
						strWhere.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
					End If
				Next
				If strWhere.Count > 0 Then
					strSQL = strSQL & " WHERE " & Join(strWhere.ToArray, " AND ")
				End If
				Using sqlConnection As New SqlConnection(g_strConnectionString)
					sqlConnection.Open()
					Using sqlCommand As New SqlCommand(strSQL, sqlConnection)
						sqlCommand.CommandTimeout = 5
						sqlCommand.Parameters.AddRange(aspParams)
						Using sqlDataAdapter As New SqlDataAdapter(sqlCommand)
							GetDataSetLike = New clsDsTRANSACTION
							' The filled dataset exposes the rows under the "TRANSACTION" table
							' name, as in every other dataset method here.
							sqlDataAdapter.Fill(GetDataSetLike, "TRANSACTION")
						End Using
					End Using
					sqlConnection.Close()
				End Using

			Catch ex As System.Threading.ThreadAbortException
				clsTrace.Exception(ex)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				' Wraps the error with the original exception as InnerException, after the trace
				' object has recorded it.
				Throw New System.ApplicationException("clsDbTRANSACTION.GetDataSet: Error retrieving data from table ""TRANSACTION"": " & ex.Message, ex)
			End Try
		End Using

	End Function

#End Region

End Class

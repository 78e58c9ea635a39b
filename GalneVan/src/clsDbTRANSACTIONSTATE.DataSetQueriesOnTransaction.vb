Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbTRANSACTIONSTATE
#Region " Public Shared Functions "

		''' <summary>
		''' Gets records from the TRANSACTIONSTATE table into a new data table instance.
		''' </summary>
		''' <param name="strOrderBy">The string (required) by which the query results will be sorted.</param>
		''' <param name="scConnection">The connection to the source database. This must already be open. It is the callers responsibility to open and close the connection.</param>
		''' <param name="stTransaction">The current SQL Transaction to be used during the database query.</param>
		''' <param name="lngfldTransactionStateID"></param>
		''' <remarks>
		''' This method returns a data table containing *all* *fields* from the TRANSACTIONSTATE table.
		''' The table will be sorted by the specified order. The actual records returned will be those
		''' records identified by the values of the passed Primary Key fields. Remember that the Primary Key
		''' may be composed of one or more fields in the table.
		''' </remarks>
		Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldTransactionStateID As Int64) As clsDtTRANSACTIONSTATE
			Using tlTraceLogger As New modPerformance.TraceObject
				Try
					' The pattern admits only a comma-separated list of column names, each plain or
					' bracketed, optionally dotted and followed by ASC or DESC. A sort text such as
					' "[fldTransactionStateDescription] DESC, fldTransactionStateID" passes, while
					' quotes, semicolons, dashes, parentheses and further words are rejected. The check must run
					' before the text is joined into the statement, because a column list cannot
					' be sent as a SQL parameter.
					If Not Regex.IsMatch(If(strOrderBy, ""), g_strOrderByListPattern) Then
						' Nothing is turned into "" and passes the check, which leaves "ORDER BY"
						' with nothing after it, so the server refuses the statement. This throw
						' sits inside the Try, so callers receive it wrapped in an
						' ApplicationException rather than as an ArgumentException.
						Throw New ArgumentException("Invalid sort order: " & strOrderBy)
					End If

					Dim strSQLStatement As String
					strSQLStatement = _
						"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
						"FROM [TRANSACTIONSTATE] WHERE [fldTransactionStateID] = @fldTransactionStateID ORDER BY " & strOrderBy

					' If the connection has a local transaction open, the command must be given
					' that transaction, or ADO.NET refuses to run it. Nothing is accepted when no
					' transaction is open.
					Using scCommand As New SqlCommand(strSQLStatement, scConnection, stTransaction)
						' Five seconds, not the ADO.NET default of thirty. A slower query raises a
						' timeout SqlException, which reaches the caller through the
						' ApplicationException below.
						scCommand.CommandTimeout = 5

						' An Int64 value gives a bigint parameter. The id never enters the SQL
						' text.
						scCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)

						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
							Dim dtData As New clsDtTRANSACTIONSTATE

							' Fill is given the typed table itself, with no table name, so the
							' rows land in it directly. When nothing matches, the table comes back
							' empty, never Nothing.
							sdaDataAdapter.Fill(dtData)
							Return dtData
						End Using
					End Using

				Catch exThread As Threading.ThreadAbortException
					' This catch comes ahead of the general catch so that a thread abort is logged
					' and rethrown unchanged, instead of being wrapped as a data error.
					tlTraceLogger.Exception(exThread)

					Throw

				Catch ex As Exception
					tlTraceLogger.Exception(ex)
					' Every other failure is wrapped here: the order check, a timeout, a bad
					' column name or a null parameter. The inner exception keeps the original type
					' and stack.
					Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataTable: Error retrieving data from table " & _
						"""TRANSACTIONSTATE"": " & ex.Message, ex)
				End Try
			End Using
		End Function

		''' <summary>
		'''		Gets all records from the TRANSACTIONSTATE table into a new data set instance.
		''' </summary>
		''' <param name="scConnection">The connection to the source database. This must already be open. It is the callers responsibility to open and close the connection.</param>
		''' <param name="stTransaction">The current SQL Transaction to be used during the database query.</param>
		''' <remarks>
		'''		This method returns a data set containing *all* records from the TRANSACTIONSTATE table. There is not Default Order to this
		'''		data. Specifically, there is no guarantee as to the order of the records returned.
		''' </remarks>
		Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As _
				clsDsTRANSACTIONSTATE
			' No filter and no ORDER BY are applied, so every row is returned in whatever order
			' the server produces.
			Using tlTraceLogger As New modPerformance.TraceObject
				Try
					Dim strSQLStatement As String
					strSQLStatement = _
						"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
						"FROM [TRANSACTIONSTATE]"

					Using scCommand As New SqlCommand(strSQLStatement, scConnection, stTransaction)
						scCommand.CommandTimeout = 5

						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
							Dim dstData As New clsDsTRANSACTIONSTATE
							' Fill finds the target table by this name. It must match the typed
							' data set's table, or the rows go into a new untyped table added
							' beside it.
							sdaDataAdapter.Fill(dstData, "TRANSACTIONSTATE")
							Return dstData
						End Using
					End Using

				Catch exThread As Threading.ThreadAbortException
					tlTraceLogger.Exception(exThread)

					Throw

				Catch ex As Exception
					tlTraceLogger.Exception(ex)
					Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataSet: Error retrieving data from table " & _
						"""TRANSACTIONSTATE"": " & ex.Message, ex)
				End Try
			End Using
		End Function

		''' <summary>
		'''		Gets all records from the TRANSACTIONSTATE table into a new data set instance.
		''' </summary>
		''' <param name="strOrderBy">The string (required) by which the query results will be sorted.</param>
		''' <param name="scConnection">The connection to the source database. This must already be open. It is 
		'''   the callers responsibility to open and close the connection.</param>
		''' <param name="stTransaction">The current SQL Transaction to be used during the database query.</param>
		''' <remarks>
		'''		This method returns a data set containing *all* records from the TRANSACTIONSTATE table. This data
		'''		will be sorted by the specified order.
		''' </remarks>
		Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, _
			ByVal stTransaction As SqlTransaction) As clsDsTRANSACTIONSTATE
			Using tlTraceLogger As New modPerformance.TraceObject
				Try
					' Nothing and "" pass this check but leave an empty ORDER BY, which the server
					' refuses. The error reaches the caller wrapped in an ApplicationException.
					If Not Regex.IsMatch(If(strOrderBy, ""), g_strOrderByListPattern) Then
						Throw New ArgumentException("Invalid sort order: " & strOrderBy)
					End If

					Dim strSQLStatement As String
					strSQLStatement = _
						"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
						"FROM [TRANSACTIONSTATE] ORDER BY " & strOrderBy

					Using scCommand As New SqlCommand(strSQLStatement, scConnection, stTransaction)
						scCommand.CommandTimeout = 5

						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
							Dim dstData As New clsDsTRANSACTIONSTATE
							sdaDataAdapter.Fill(dstData, "TRANSACTIONSTATE")
							Return dstData
						End Using
					End Using

				Catch exThread As Threading.ThreadAbortException
					tlTraceLogger.Exception(exThread)

					Throw

				Catch ex As Exception
					tlTraceLogger.Exception(ex)
					Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataSet: Error retrieving data from table " & _
						"""TRANSACTIONSTATE"": " & ex.Message, ex)
				End Try
			End Using
		End Function

		''' <summary>
		'''		Gets records from the TRANSACTIONSTATE table into a new data set instance.
		''' </summary>
		''' <param name="scConnection">The connection to the source database. This must already be open. It is the callers responsibility to open and close the connection.</param>
		''' <param name="stTransaction">The current SQL Transaction to be used during the database query.</param>
		''' <param name="aspParams">An array of SqlParameters used to constrain the resulting data set. Each instance must be a fully constructed parameter referring to a field in the table. If a parameter refers to a non-existent field, then this method will throw an exception if executed.</param>
		''' <remarks>
		'''		This method returns a data set containing *all* *fields* from the TRANSACTIONSTATE table.
		'''		There is not Default Order to this data. Specifically, there is no guarantee as to the order of the records returned.
		'''		The actual records returned will be filtered using the specified array of parameters (aspParams).
		''' </remarks>
		Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As _
				clsDsTRANSACTIONSTATE
			Using tlTraceLogger As New modPerformance.TraceObject
				Try
					Dim strSQLStatement As String
					Dim spParam As SqlParameter
					Dim lstWhereClauses As New List(Of String)

					strSQLStatement = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
							"FROM [TRANSACTIONSTATE]"

					' Each parameter name serves as both the SQL variable and the column name. For
					' example "@fldTransactionStateActive" becomes "[fldTransactionStateActive] =
					' @fldTransactionStateActive". Called with no extra arguments, ParamArray
					' passes an empty array, so no WHERE is added and every row is returned.
					For Each spParam In aspParams
						' The name is used once as written and once with the '@' removed. Without
						' the leading '@' the variable in the statement would not match the
						' parameter sent with the command.
						If Not spParam.ParameterName.StartsWith("@"c) Then
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
						End If
						' Trim removes every leading and trailing '@', not just the first one, so
						' the bracketed column name never contains one.
						lstWhereClauses.Add("[" & spParam.ParameterName.Trim(CChar("@"c)) & "] = " & spParam.ParameterName)
					Next
					If lstWhereClauses.Count > 0 Then
						' Conditions are only ever joined with AND. Two parameters give " WHERE
						' [fldTransactionStateID] = @fldTransactionStateID AND
						' [fldTransactionStateActive] = @fldTransactionStateActive".
						strSQLStatement &= " WHERE " & String.Join(" AND ", lstWhereClauses.ToArray)
					End If

					Using scCommand As New SqlCommand(strSQLStatement, scConnection, stTransaction)
						scCommand.CommandTimeout = 5

						' A SqlParameter can belong to only one parameter collection. Adding one
						' still held by another command's collection throws, so callers should
						' build new parameter instances for each call.
						scCommand.Parameters.AddRange(aspParams)

						Using adpDataAdapter As New SqlDataAdapter(scCommand)
							Dim dsData As New clsDsTRANSACTIONSTATE

							adpDataAdapter.Fill(dsData, "TRANSACTIONSTATE")
							Return dsData
						End Using
					End Using

				Catch exThread As Threading.ThreadAbortException
					tlTraceLogger.Exception(exThread)

					Throw

				Catch ex As Exception
					tlTraceLogger.Exception(ex)
					Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataSet: Error retrieving data from table " & _
						"""TRANSACTIONSTATE"": " & ex.Message, ex)
				End Try
			End Using
		End Function

		''' <summary>
		'''		Gets records from the TRANSACTIONSTATE table into a new data set instance.
		''' </summary>
		''' <param name="strOrderBy">The string (required) by which the query results will be sorted.</param>
		''' <param name="scConnection">The connection to the source database. This must already be open. It is the callers responsibility to open and close the connection.</param>
		''' <param name="stTransaction">The current SQL Transaction to be used during the database query.</param>
		''' <param name="aspParams">An array of SqlParameters used to constrain the resulting data set. Each instance must be a fully constructed parameter referring to a field in the table. If a parameter refers to a non-existent field, then this method will throw an exception if executed.</param>
		''' <remarks>
		'''		This method returns a data set containing *all* *fields* from the TRANSACTIONSTATE table.
		'''		The data will be sorted by the specified order.
		'''		The actual records returned will be filtered using the specified array of parameters (aspParams).
		''' </remarks>
		Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, _
				ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As _
				clsDsTRANSACTIONSTATE
			Using tlTraceLogger As New modPerformance.TraceObject
				Try
					Dim strSQLStatement As String
					Dim spParam As SqlParameter
					Dim lstWhereClauses As New List(Of String)

					strSQLStatement = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
							"FROM [TRANSACTIONSTATE]"

					For Each spParam In aspParams
						If Not spParam.ParameterName.StartsWith("@"c) Then
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
						End If
						lstWhereClauses.Add("[" & spParam.ParameterName.Trim(CChar("@"c)) & "] = " & spParam.ParameterName)
					Next
					If lstWhereClauses.Count > 0 Then
						strSQLStatement &= " WHERE " & String.Join(" AND ", lstWhereClauses.ToArray)
					End If

					' Both this check and the '@' check run before any command is created. A
					' rejected call never reaches the database.
					If Not Regex.IsMatch(If(strOrderBy, ""), g_strOrderByListPattern) Then
						Throw New ArgumentException("Invalid sort order: " & strOrderBy)
					End If
					' T-SQL requires ORDER BY after WHERE, so this append has to stay after the
					' conditions are built.
					strSQLStatement &= " ORDER BY " & strOrderBy

					Using scCommand As New SqlCommand(strSQLStatement, scConnection, stTransaction)
						scCommand.CommandTimeout = 5

						scCommand.Parameters.AddRange(aspParams)

						Using adpDataAdapter As New SqlDataAdapter(scCommand)
							Dim dsData As New clsDsTRANSACTIONSTATE

							adpDataAdapter.Fill(dsData, "TRANSACTIONSTATE")
							Return dsData
						End Using
					End Using

				Catch exThread As Threading.ThreadAbortException
					tlTraceLogger.Exception(exThread)

					Throw

				Catch ex As Exception
					tlTraceLogger.Exception(ex)
					Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataSet: Error retrieving data from table " & _
						"""TRANSACTIONSTATE"": " & ex.Message, ex)
				End Try
			End Using
		End Function

		''' <summary>
		'''		Gets records from the TRANSACTIONSTATE table into a new data set instance.
		''' </summary>
		''' <param name="scConnection">The connection to the source database. This must already be open. It is the callers responsibility to open and close the connection.</param>
		''' <param name="stTransaction">The current SQL Transaction to be used during the database query.</param>
		''' <param name="aspParams">An array of SqlParameters used to constrain the resulting data set. Each instance must be a fully constructed parameter referring to a field in the table. If a parameter refers to a non-existent field, then this method will throw an exception if executed.</param>
		''' <remarks>
		'''		This method returns a data set containing *all* *fields* from the TRANSACTIONSTATE table. The actual records returned will be filtered using the
		'''		specified array of parameters (aspParams). This method is different from the normal GetDataSet by the fact that if the specified parameters
		'''		are of type String (varchar or char) they are converted to "LIKE" comparison rather than "=". This allows for wild cards to be used in the strings.
		''' </remarks>
		Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As _
				clsDsTRANSACTIONSTATE
			Using tlTraceLogger As New modPerformance.TraceObject
				Try
					Dim strSQLStatement As String
					Dim spParam As SqlParameter
					Dim lstWhereClauses As New List(Of String)

					strSQLStatement = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
							"FROM [TRANSACTIONSTATE]"

					For Each spParam In aspParams
						If Not spParam.ParameterName.StartsWith("@"c) Then
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
						End If
						' Only values whose runtime type is String get LIKE, so '%' and '_' inside
						' them act as wildcards; "A%" matches any value starting with A. Numbers,
						' booleans, Nothing and DBNull.Value fall through to "=". The choice
						' follows the Value, not the parameter's SqlDbType.
						If TypeOf (spParam.Value) Is String Then
							' A string meant literally that contains '%', '_' or '[' is still read
							' as a pattern here. The caller has to escape those characters.
							lstWhereClauses.Add("[" & spParam.ParameterName.Trim(CChar("@"c)) & "] LIKE " & spParam.ParameterName)
						Else
							lstWhereClauses.Add("[" & spParam.ParameterName.Trim(CChar("@"c)) & "] = " & spParam.ParameterName)
						End If
					Next
					If lstWhereClauses.Count > 0 Then
						strSQLStatement &= " WHERE " & String.Join(" AND ", lstWhereClauses.ToArray)
					End If

					Using scCommand As New SqlCommand(strSQLStatement, scConnection, stTransaction)
						scCommand.CommandTimeout = 5

						' Adding these parameters ties them to this command's collection, so they
						' cannot be reused by a following call.
						scCommand.Parameters.AddRange(aspParams)

						Using adpDataAdapter As New SqlDataAdapter(scCommand)
							Dim dsData As New clsDsTRANSACTIONSTATE

							adpDataAdapter.Fill(dsData, "TRANSACTIONSTATE")
							Return dsData
						End Using
					End Using

				Catch exThread As Threading.ThreadAbortException
					tlTraceLogger.Exception(exThread)

					Throw

				Catch ex As Exception
					tlTraceLogger.Exception(ex)
					Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataSet: Error retrieving data from table " & _
						"""TRANSACTIONSTATE"": " & ex.Message, ex)
				End Try
			End Using
		End Function

		''' <summary>
		'''		Gets records from the TRANSACTIONSTATE table into a new data set instance.
		''' </summary>
		''' <param name="strOrderBy">The string (required) by which the query results will be sorted.</param>
		''' <param name="scConnection">The connection to the source database. This must already be open. It is the callers responsibility to open and close the connection.</param>
		''' <param name="stTransaction">The current SQL Transaction to be used during the database query.</param>
		''' <param name="aspParams">An array of SqlParameters used to constrain the resulting data set. Each instance must be a fully constructed parameter referring to a field in the table. If a parameter refers to a non-existent field, then this method will throw an exception if executed.</param>
		''' <remarks>
		'''		This method returns a data set containing *all* *fields* from the TRANSACTIONSTATE table. The actual records returned will be filtered using the
		'''		specified array of parameters (aspParams) and will be sorted by the specified order.
		'''		This method is different from the normal GetDataSet by the fact that if the specified parameters
		'''		are of type String (varchar or char) they are converted to "LIKE" comparison rather than "=". This allows for wild cards to be used in the strings.
		''' </remarks>
		Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, _
				ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As _
				clsDsTRANSACTIONSTATE
			Using tlTraceLogger As New modPerformance.TraceObject
				Try
					Dim strSQLStatement As String
					Dim spParam As SqlParameter
					Dim lstWhereClauses As New List(Of String)

					strSQLStatement = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
							"FROM [TRANSACTIONSTATE]"

					For Each spParam In aspParams
						If Not spParam.ParameterName.StartsWith("@"c) Then
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
						End If
						' The same rule as in GetDataSetLike applies: String values compare with
						' LIKE, and everything else uses "=".
						If TypeOf (spParam.Value) Is String Then
							lstWhereClauses.Add("[" & spParam.ParameterName.Trim(CChar("@"c)) & "] LIKE " & spParam.ParameterName)
						Else
							lstWhereClauses.Add("[" & spParam.ParameterName.Trim(CChar("@"c)) & "] = " & spParam.ParameterName)
						End If
					Next
					If lstWhereClauses.Count > 0 Then
						strSQLStatement &= " WHERE " & String.Join(" AND ", lstWhereClauses.ToArray)
					End If

					' The order text is checked the same way as in the other sorted methods. It is
					' appended only after the LIKE and "=" conditions.
					If Not Regex.IsMatch(If(strOrderBy, ""), g_strOrderByListPattern) Then
						Throw New ArgumentException("Invalid sort order: " & strOrderBy)
					End If
					strSQLStatement &= " ORDER BY " & strOrderBy

					Using scCommand As New SqlCommand(strSQLStatement, scConnection, stTransaction)
						scCommand.CommandTimeout = 5

						scCommand.Parameters.AddRange(aspParams)

						Using adpDataAdapter As New SqlDataAdapter(scCommand)
							Dim dsData As New clsDsTRANSACTIONSTATE

							adpDataAdapter.Fill(dsData, "TRANSACTIONSTATE")
							Return dsData
						End Using
					End Using

				Catch exThread As Threading.ThreadAbortException
					tlTraceLogger.Exception(exThread)

					Throw

				Catch ex As Exception
					tlTraceLogger.Exception(ex)
					Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataSet: Error retrieving data from table " & _
						"""TRANSACTIONSTATE"": " & ex.Message, ex)
				End Try
			End Using
		End Function

		''' <summary>
		'''		Gets records from the TRANSACTIONSTATE table into a new data set instance.
		''' </summary>
		''' <param name="scConnection">The connection to the source database. This must already be open. It is the callers responsibility to open and close the connection.</param>
		''' <param name="stTransaction">The current SQL Transaction to be used during the database query.</param>
		''' <param name="lngfldTransactionStateID"></param>
		''' <remarks>
		'''		This method returns a data set containing *all* *fields* from the TRANSACTIONSTATE table.
		'''		There is not Default Order to this data. Specifically, there is no guarantee as to the order of the records returned.
		'''		The actual records returned will be identified by the values of the passed Primary Key fields.
		'''		Remember that the Primary Key may be composed of one or more fields in the table.
		''' </remarks>
		Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
			ByVal lngfldTransactionStateID As Int64) As clsDsTRANSACTIONSTATE
			Using tlTraceLogger As New modPerformance.TraceObject
				Try

					Dim strSQLStatement As String
					strSQLStatement = _
						"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
						"FROM [TRANSACTIONSTATE] WHERE [fldTransactionStateID] = @fldTransactionStateID"

					Using scCommand As New SqlCommand(strSQLStatement, scConnection, stTransaction)
						scCommand.CommandTimeout = 5

						' This is the same bigint parameter as in GetRecord. No ORDER BY is
						' applied here.
						scCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)

						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
							Dim dstData As New clsDsTRANSACTIONSTATE
							sdaDataAdapter.Fill(dstData, "TRANSACTIONSTATE")
							Return dstData
						End Using
					End Using

				Catch exThread As Threading.ThreadAbortException
					tlTraceLogger.Exception(exThread)

					Throw

				Catch ex As Exception
					tlTraceLogger.Exception(ex)
					Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetDataSet: Error retrieving data from table " & _
						"""TRANSACTIONSTATE"": " & ex.Message, ex)
				End Try
			End Using
		End Function

		''' <summary>
		'''		Gets a single TRANSACTIONSTATE record and returns a data set containing that information.
		''' </summary>
		''' <param name="scConnection">The connection to the source database. This must already be open. It is the callers responsibility to open and close the connection.</param>
		''' <param name="stTransaction">The current SQL Transaction to be used during the database query.</param>
		''' <param name="lngfldTransactionStateID"></param>
		''' <remarks>This method returns a data set containing *all* *fields* from the TRANSACTIONSTATE table. If a record is found that matches the specified
		''' primary key, then it will be the only record in the returned data set. If the record (row) is *not* found then an empty, 
		''' but valid data set will be returned.</remarks>
		Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldTransactionStateID As Int64) As _
				clsDsTRANSACTIONSTATE
			Using tlTraceLogger As New modPerformance.TraceObject
				Try

					Dim strSQLStatement As String
					strSQLStatement = _
						"SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
						"FROM [TRANSACTIONSTATE] WHERE [fldTransactionStateID] = @fldTransactionStateID"

					Using scCommand As New SqlCommand(strSQLStatement, scConnection, stTransaction)
						scCommand.CommandTimeout = 5

						' With a bigint id compared by "=", only rows with exactly that id come
						' back. When none matches, the data set is empty, not Nothing.
						scCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)

						Using sdaDataAdapter As New SqlDataAdapter(scCommand)
							Dim dsData As New clsDsTRANSACTIONSTATE
							sdaDataAdapter.Fill(dsData, "TRANSACTIONSTATE")
							Return dsData
						End Using
					End Using

				Catch exThread As Threading.ThreadAbortException
					tlTraceLogger.Exception(exThread)

					Throw

				Catch ex As Exception
					tlTraceLogger.Exception(ex)
					Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetRecord: Error retrieving data from table " & _
						"""TRANSACTIONSTATE"": " & ex.Message, ex)
				End Try
			End Using
		End Function

		''' <summary>
		'''		Gets the TRANSACTIONSTATE records identified by the specified parameters and returns a data set containing that information.
		''' </summary>
		''' <param name="scConnection">The connection to the source database. This must already be open. It is the callers responsibility to open and close the connection.</param>
		''' <param name="stTransaction">The current SQL Transaction to be used during the database query.</param>
		''' <param name="aspParams">An array of SqlParameters used to constrain the resulting data set. Each instance must be a fully constructed parameter referring to a Primary Key field in the table.
		''' Since this method is meant to return records identified by the Primary Key (or keys) then the <paramref name="aspParams">array of parameters</paramref>
		''' should reference all of the Primary Key fields.</param>
		''' <remarks>
		'''		This method returns a data set containing *all* *fields* from the TRANSACTIONSTATE table.
		'''		There is not Default Order to this data. Specifically, there is no guarantee as to the order of the records returned.
		'''		The actual records returned will be filtered using the specified array of parameters (aspParams).
		'''		If the record (row) is <b>not</b> found then an empty, but valid data set will be returned.
		'''		<seealso cref="GetRecord"/>
		''' </remarks>
		Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As _
				clsDsTRANSACTIONSTATE
			Using tlTraceLogger As New modPerformance.TraceObject
				Try
					Dim strSQLStatement As String
					Dim spParam As SqlParameter
					Dim lstWhereClauses As New List(Of String)

					strSQLStatement = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
							"FROM [TRANSACTIONSTATE]"

					' Although meant for key fields, any column name is accepted here. With no
					' parameters at all, every row comes back, not a single record.
					For Each spParam In aspParams
						If Not spParam.ParameterName.StartsWith("@"c) Then
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
						End If
						lstWhereClauses.Add("[" & spParam.ParameterName.Trim(CChar("@"c)) & "] = " & spParam.ParameterName)
					Next
					If lstWhereClauses.Count > 0 Then
						strSQLStatement &= " WHERE " & String.Join(" AND ", lstWhereClauses.ToArray)
					End If

					Using scCommand As New SqlCommand(strSQLStatement, scConnection, stTransaction)
						scCommand.CommandTimeout = 5

						scCommand.Parameters.AddRange(aspParams)

						Using adpDataAdapter As New SqlDataAdapter(scCommand)
							Dim dsData As New clsDsTRANSACTIONSTATE

							adpDataAdapter.Fill(dsData, "TRANSACTIONSTATE")
							Return dsData
						End Using
					End Using

				Catch exThread As Threading.ThreadAbortException
					tlTraceLogger.Exception(exThread)

					Throw

				Catch ex As Exception
					tlTraceLogger.Exception(ex)
					Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetRecord: Error retrieving data from table " & _
						"""TRANSACTIONSTATE"": " & ex.Message, ex)
				End Try
			End Using
		End Function

		''' <summary>
		'''		Gets the TRANSACTIONSTATE records matching the specified parameters and returns a populated clsDsTRANSACTIONSTATE instance.
		''' </summary>
		''' <param name="scConnection">The connection to the source database. This must already be open. It is the callers responsibility to open and close the connection.</param>
		''' <param name="stTransaction">The current SQL Transaction to be used during the database query.</param>
		''' <param name="aspParams">An array of SqlParameters used to constrain the resulting data set. Each instance must be a fully constructed parameter referring to a field in the table.
		''' If a parameter refers to a non-existent field, then this method will throw an exception if executed.</param>
		''' <remarks>This method returns a data set containing *all* *fields* from the TRANSACTIONSTATE table, filtered by the
		''' specified <paramref name="aspParams">parameters</paramref>. All matching records are returned; if none match, the data set is empty.
		''' This method is different from the normal GetDataSet by the fact that if the specified parameters
		''' are of type String (varchar or char) they are converted to "LIKE" comparison rather than "=". This allows for wild cards to be used in the strings.
		''' </remarks>
		Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As _
				clsDsTRANSACTIONSTATE
			Using tlTraceLogger As New modPerformance.TraceObject
				Try
					Dim strSQLStatement As String
					Dim spParam As SqlParameter
					Dim lstWhereClauses As New List(Of String)

					strSQLStatement = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
							"FROM [TRANSACTIONSTATE]"

					For Each spParam In aspParams
						If Not spParam.ParameterName.StartsWith("@"c) Then
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
						End If
						' String values compare with LIKE, so one call can return many rows. Other
						' values use "=".
						If TypeOf (spParam.Value) Is String Then
							lstWhereClauses.Add("[" & spParam.ParameterName.Trim(CChar("@"c)) & "] LIKE " & spParam.ParameterName)
						Else
							lstWhereClauses.Add("[" & spParam.ParameterName.Trim(CChar("@"c)) & "] = " & spParam.ParameterName)
						End If
					Next
					If lstWhereClauses.Count > 0 Then
						strSQLStatement &= " WHERE " & String.Join(" AND ", lstWhereClauses.ToArray)
					End If

					Using scCommand As New SqlCommand(strSQLStatement, scConnection, stTransaction)
						scCommand.CommandTimeout = 5

						' Adding these parameters ties them to this command's collection, so they
						' cannot be reused by a following call.
						scCommand.Parameters.AddRange(aspParams)

						Using adpDataAdapter As New SqlDataAdapter(scCommand)
							Dim dsData As New clsDsTRANSACTIONSTATE

							adpDataAdapter.Fill(dsData, "TRANSACTIONSTATE")
							Return dsData
						End Using
					End Using

				Catch exThread As Threading.ThreadAbortException
					tlTraceLogger.Exception(exThread)

					Throw

				Catch ex As Exception
					tlTraceLogger.Exception(ex)
					Throw New ApplicationException("clsDbTRANSACTIONSTATE.GetRecord: Error retrieving data from table " & _
						"""TRANSACTIONSTATE"": " & ex.Message, ex)
				End Try
			End Using
		End Function


		''' <summary>
		''' Fills the specified data set with all records from the TRANSACTIONSTATE table.
		''' </summary>
		''' <param name="dsDataSet">An instance of System.Data.DataSet that must already have been instantiated.</param>
		''' <remarks>
		''' This method will fill the specified dataset with *all* *fields* and *all* *records* from the TRANSACTIONSTATE table.
		''' </remarks>
		Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
			' This method opens its own connection from g_strConnectionString. It runs outside any
			' transaction the caller may hold, because none is passed in.
			Using tlTraceLogger As New modPerformance.TraceObject
				Dim strSQLStatement As String

				Try
					strSQLStatement = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
						"FROM [TRANSACTIONSTATE]"

					Using scConnection As New SqlConnection(g_strConnectionString)
						scConnection.Open()

						Using scCommand As New SqlCommand(strSQLStatement, scConnection)
							scCommand.CommandTimeout = 5

							Using adpDataAdapter As New SqlDataAdapter(scCommand)
								' Rows go into the caller's table named TRANSACTIONSTATE, which is
								' created if missing. If that table already holds rows, Fill adds
								' to them, or refreshes rows with matching keys when the table has
								' a primary key; it never clears the table first.
								adpDataAdapter.Fill(dsDataSet, "TRANSACTIONSTATE")

							End Using
						End Using
						' This line is skipped when an exception is thrown. Leaving the Using
						' block still closes the connection.
						scConnection.Close()

					End Using
				Catch exThread As Threading.ThreadAbortException
					tlTraceLogger.Exception(exThread)

					Throw

				Catch ex As Exception
					tlTraceLogger.Exception(ex)
					Throw New ApplicationException("clsDbTRANSACTIONSTATE.Fill: Error retrieving data from table " & _
						"""TRANSACTIONSTATE"": " & ex.Message, ex)
				End Try
			End Using
		End Sub

		''' <summary>
		''' Fills the specified data set with the records from the TRANSACTIONSTATE table using a sorted query.
		''' </summary>
		''' <param name="dsDataSet">An instance of System.Data.DataSet that must already have been instantiated.</param>
		''' <param name="strOrderBy">The string (required) by which the query results will be sorted.</param>
		''' <remarks>
		''' This method will fill the specified dataset with *all* *fields* and *all* *records* from the TRANSACTIONSTATE table.
		''' </remarks>
		Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
			Using tlTraceLogger As New modPerformance.TraceObject
				Dim strSQLStatement As String

				Try
					' This uses the same check and the same empty-text outcome as the other sorted
					' methods.
					If Not Regex.IsMatch(If(strOrderBy, ""), g_strOrderByListPattern) Then
						Throw New ArgumentException("Invalid sort order: " & strOrderBy)
					End If

					strSQLStatement = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
						"FROM [TRANSACTIONSTATE] ORDER BY " & strOrderBy

					' This is a separate connection, opened and closed within this call. The
					' caller's connection and transaction are not used.
					Using scConnection As New SqlConnection(g_strConnectionString)
						scConnection.Open()

						Using scCommand As New SqlCommand(strSQLStatement, scConnection)
							scCommand.CommandTimeout = 5

							Using adpDataAdapter As New SqlDataAdapter(scCommand)
								' Rows are added to or merged into the caller's existing
								' TRANSACTIONSTATE table. The sort order applies only to the rows
								' read by this call.
								adpDataAdapter.Fill(dsDataSet, "TRANSACTIONSTATE")

							End Using

						End Using
						' This line is skipped on an exception. Disposal at the end of the Using
						' block closes the connection in that case.
						scConnection.Close()

					End Using
				Catch exThread As Threading.ThreadAbortException
					tlTraceLogger.Exception(exThread)

					Throw

				Catch ex As Exception
					tlTraceLogger.Exception(ex)
					Throw New ApplicationException("clsDbTRANSACTIONSTATE.Fill: Error retrieving data from table " & _
						"""TRANSACTIONSTATE"": " & ex.Message, ex)
				End Try
			End Using
		End Sub

		''' <summary>
		''' Fills the specified data set with a filtered set of records from the TRANSACTIONSTATE table.
		''' </summary>
		''' <param name="dsDataSet">An instance of System.Data.DataSet that must already have been instantiated.</param>
		''' <param name="aspParams">An array of parameters used to filter the result set.</param>
		''' <remarks>
		''' This method will fill the specified dataset with *all* *fields* of the records from the TRANSACTIONSTATE table that match the parameters.
		''' </remarks>
		Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
			Using tlTraceLogger As New modPerformance.TraceObject
				Dim strSQLStatement As String

				Try
					Dim spParam As SqlParameter
					Dim lstWhereClauses As New List(Of String)

					strSQLStatement = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] " & _
							"FROM [TRANSACTIONSTATE]"

					For Each spParam In aspParams
						If Not spParam.ParameterName.StartsWith("@"c) Then
							Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
						End If
						lstWhereClauses.Add("[" & spParam.ParameterName.Trim(CChar("@"c)) & "] = " & spParam.ParameterName)
					Next
					If lstWhereClauses.Count > 0 Then
						strSQLStatement &= " WHERE " & String.Join(" AND ", lstWhereClauses.ToArray)
					End If

					' The WHERE clause is built before the connection opens, so a bad parameter
					' name fails without touching the database.
					Using scConnection As New SqlConnection(g_strConnectionString)
						scConnection.Open()

						Using scCommand As New SqlCommand(strSQLStatement, scConnection)
							scCommand.CommandTimeout = 5

							' These parameters become owned by this command's collection. Pass new
							' instances on each call.
							scCommand.Parameters.AddRange(aspParams)

							Using adpDataAdapter As New SqlDataAdapter(scCommand)
								' Matching rows are added to or merged into the caller's table.
								' Rows already in it that do not match the filter stay.
								adpDataAdapter.Fill(dsDataSet, "TRANSACTIONSTATE")

							End Using
						End Using
						' This line is skipped on an exception. Disposal at the end of the Using
						' block closes the connection in that case.
						scConnection.Close()

					End Using
				Catch exThread As Threading.ThreadAbortException
					tlTraceLogger.Exception(exThread)

					Throw

				Catch ex As Exception
					tlTraceLogger.Exception(ex)
					Throw New ApplicationException("clsDbTRANSACTIONSTATE.Fill: Error retrieving data from table " & _
						"""TRANSACTIONSTATE"": " & ex.Message, ex)
				End Try
			End Using
		End Sub

#End Region

End Class

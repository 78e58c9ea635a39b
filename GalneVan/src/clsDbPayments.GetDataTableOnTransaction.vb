' Reads the Payments table on a connection and transaction supplied by the caller. It returns the
' first matching row, a filled typed table or a filled typed data set. Each method starts from the
' same five-column SELECT, may add a WHERE clause built from parameter names, an ORDER BY, or
' both, and fills the result through a SqlDataAdapter with a 60-second command timeout. Every
' method works inside a modPerformance.TraceObject and reports any exception to it. Thread aborts
' are rethrown unchanged, and every other failure is wrapped in an ApplicationException that names
' the table. The caller keeps the connection and transaction, and these methods never commit, roll
' back or dispose them.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPayments

	''' <summary>
	''' Returns the first row of the whole table, or Nothing when the table is empty. There is no
	''' ORDER BY, so the server decides which row comes first.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDrPayments
		' The Using block spans the whole method, including the Return, so the trace object is
		' disposed after the result is chosen or after an exception leaves the method.
		Using objTrace As New modPerformance.TraceObject
			Dim drReturn As clsDrPayments = Nothing

			Try
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"

				Using sqlCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					' A query running longer than 60 seconds raises a SqlException, which reaches
					' the general catch below and is wrapped there.
					sqlCommand.CommandTimeout = 60

					Using sqlAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
						Using dtPayments As New clsDtPayments
							sqlAdapter.Fill(dtPayments)
							If dtPayments.Rows.Count > 0 Then
								' Only the first row is kept and any further matches are ignored.
								' When no row comes back, drReturn stays Nothing and the caller
								' receives Nothing.
								drReturn = dtPayments.Rows(0)
							End If
						End Using
					End Using
				End Using
			Catch exp As Threading.ThreadAbortException
				' The ThreadAbortException is caught on its own so it is traced but not wrapped.
				' The runtime raises it again at the end of the catch in any case, so wrapping it
				' would not stop it.
				objTrace.Exception(exp)
				Throw
			Catch exp As Exception
				objTrace.Exception(exp)
				' The original exception is passed on as InnerException, so the SQL error detail
				' survives the wrapping.
				Throw New ApplicationException("clsDbPayments.GetDataRow: Error retrieving data from table ""Payments"": " & exp.Message(), exp)
			End Try
			Return drReturn
		End Using
	End Function

	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDrPayments
		Using objTrace As New modPerformance.TraceObject
			Dim drReturn As clsDrPayments = Nothing

			Try
				Dim lstWHERE As New List(Of String)
				Dim spParam As SqlParameter

				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"

				For Each spParam In aspParams
					' The column name is taken from the parameter name, so a missing "@" could not
					' form a valid placeholder. This Throw is inside the Try, so callers receive
					' it wrapped by the general catch, just like a database error.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' Trim removes "@" from both ends of the name to form the bracketed column
					' name. The parameter name itself stays in the text as the placeholder, so
					' values never enter the SQL string.
					lstWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
				Next

				If lstWHERE.Count > 0 Then
					' Join with " AND " means every condition must hold. The code has no way to
					' express OR between parameters.
					strSQL &= " WHERE " & Join(lstWHERE.ToArray(), " AND ")
				End If
				Using sqlCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					sqlCommand.CommandTimeout = 60

					' The caller's own SqlParameter objects are added, not copies. Their names
					' must match the placeholders written into the WHERE text above.
					sqlCommand.Parameters.AddRange(aspParams)
					Using sqlAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
						Using dtPayments As New clsDtPayments
							sqlAdapter.Fill(dtPayments)
							If dtPayments.Rows.Count > 0 Then
								drReturn = dtPayments.Rows(0)
							End If
						End Using
					End Using
				End Using
			Catch exp As Threading.ThreadAbortException
				objTrace.Exception(exp)
				Throw
			Catch exp As Exception
				objTrace.Exception(exp)
				Throw New ApplicationException("clsDbPayments.GetDataRow: Error retrieving data from table ""Payments"": " & exp.Message(), exp)
			End Try
			Return drReturn
		End Using
	End Function

	Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDrPayments
		Using objTrace As New modPerformance.TraceObject
			Dim drReturn As clsDrPayments = Nothing

			Try
				Dim lstWHERE As New List(Of String)
				Dim spParam As SqlParameter

				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"

				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' The test is on the runtime type of Value, not on SqlDbType. A Nothing or
					' DBNull value is not a String, so it takes the "=" branch.
					If TypeOf (spParam.Value) Is String Then
						lstWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & spParam.ParameterName)
					Else
						lstWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
					End If
				Next

				If lstWHERE.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWHERE.ToArray(), " AND ")
				End If
				Using sqlCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					sqlCommand.CommandTimeout = 60

					sqlCommand.Parameters.AddRange(aspParams)
					Using sqlAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
						Using dtPayments As New clsDtPayments
							sqlAdapter.Fill(dtPayments)
							If dtPayments.Rows.Count > 0 Then
								drReturn = dtPayments.Rows(0)
							End If
						End Using
					End Using
				End Using
			Catch exp As Threading.ThreadAbortException
				objTrace.Exception(exp)
				Throw
			Catch exp As Exception
				objTrace.Exception(exp)
				Throw New ApplicationException("clsDbPayments.GetDataRow: Error retrieving data from table ""Payments"": " & exp.Message(), exp)
			End Try
			Return drReturn
		End Using
	End Function

	''' <summary>
	''' Filters on the ID alone, with the SQL text fixed. AddWithValue infers the parameter type
	''' from the Long argument, which maps to BigInt.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldPaymentID As Long) As clsDrPayments
		Using objTrace As New modPerformance.TraceObject
			Dim drReturn As clsDrPayments = Nothing

			Try
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments] WHERE [fldPaymentID] = @fldPaymentID"

				Using sqlCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					sqlCommand.CommandTimeout = 60

					sqlCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
					Using sqlAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
						Using dtPayments As New clsDtPayments
							sqlAdapter.Fill(dtPayments)
							If dtPayments.Rows.Count > 0 Then
								drReturn = dtPayments.Rows(0)
							End If
						End Using
					End Using
				End Using
			Catch exp As Threading.ThreadAbortException
				objTrace.Exception(exp)
				Throw
			Catch exp As Exception
				objTrace.Exception(exp)
				Throw New ApplicationException("clsDbPayments.GetDataRow: Error retrieving data from table ""Payments"": " & exp.Message(), exp)
			End Try
			Return drReturn
		End Using
	End Function

	''' <summary>
	''' Returns every row of the table. When the table is empty, the result is an empty
	''' clsDtPayments, never Nothing. The returned table is created here and handed to the caller,
	''' so it sits outside any Using block.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtPayments
		Using objTrace As New modPerformance.TraceObject
			' dtReturn is left unassigned at first. Every path that reaches the Return has already
			' assigned it, because any earlier failure throws instead.
			Dim dtReturn As clsDtPayments

			Try
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
				Using sqlCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					sqlCommand.CommandTimeout = 60
					Using sqlAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
						dtReturn = New clsDtPayments
						sqlAdapter.Fill(dtReturn)
					End Using
				End Using
			Catch exp As Threading.ThreadAbortException
				objTrace.Exception(exp)
				Throw
			Catch exp As Exception
				objTrace.Exception(exp)
				Throw New ApplicationException("clsDbPayments.GetDataTable: Error retrieving data from table ""Payments"": " & exp.Message(), exp)
			End Try
			Return dtReturn
		End Using
	End Function


	''' <summary>
	''' strOrderBy is appended to the SQL text as given, so it must be valid ORDER BY text such as
	''' "[fldPaymentDescription] DESC". An empty or Nothing value becomes "(SELECT NULL)", which
	''' keeps the ORDER BY syntax valid without imposing any order.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtPayments
		Using objTrace As New modPerformance.TraceObject
			Dim dtReturn As clsDtPayments

			Try
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using sqlCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					sqlCommand.CommandTimeout = 60
					Using sqlAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
						dtReturn = New clsDtPayments
						sqlAdapter.Fill(dtReturn)
					End Using
				End Using
			Catch exp As Threading.ThreadAbortException
				objTrace.Exception(exp)
				Throw
			Catch exp As Exception
				objTrace.Exception(exp)
				Throw New ApplicationException("clsDbPayments.GetDataTable: Error retrieving data from table ""Payments"": " & exp.Message(), exp)
			End Try
			Return dtReturn
		End Using
	End Function

	''' <summary>
	''' Applies the same AND-joined equality filter as the parameter overload of GetDataRow, but
	''' returns all matching rows as a table.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDtPayments
		Using objTrace As New modPerformance.TraceObject
			Dim dtReturn As clsDtPayments

			Try
				Dim lstWHERE As New List(Of String)
				Dim spParam As SqlParameter

				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' Each condition is built from the parameter name alone. Passing two
					' parameters with the same name therefore repeats the same condition, and the
					' command then holds a duplicate parameter name.
					lstWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
				Next

				If lstWHERE.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWHERE.ToArray(), " AND ")
				End If
				Using sqlCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					sqlCommand.CommandTimeout = 60
					sqlCommand.Parameters.AddRange(aspParams)
					Using sqlAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
						dtReturn = New clsDtPayments
						sqlAdapter.Fill(dtReturn)
					End Using
				End Using
			Catch exp As Threading.ThreadAbortException
				objTrace.Exception(exp)
				Throw
			Catch exp As Exception
				objTrace.Exception(exp)
				Throw New ApplicationException("clsDbPayments.GetDataTable: Error retrieving data from table ""Payments"": " & exp.Message(), exp)
			End Try
			Return dtReturn
		End Using
	End Function


	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDtPayments
		Using objTrace As New modPerformance.TraceObject
			Dim dtReturn As clsDtPayments

			Try
				Dim lstWHERE As New List(Of String)
				Dim spParam As SqlParameter

				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					lstWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
				Next

				If lstWHERE.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWHERE.ToArray(), " AND ")
				End If
				' The ORDER BY is appended only after the WHERE clause is complete, because SQL
				' requires that order of clauses.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using sqlCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					sqlCommand.CommandTimeout = 60
					sqlCommand.Parameters.AddRange(aspParams)
					Using sqlAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
						dtReturn = New clsDtPayments
						sqlAdapter.Fill(dtReturn)
					End Using
				End Using
			Catch exp As Threading.ThreadAbortException
				objTrace.Exception(exp)
				Throw
			Catch exp As Exception
				objTrace.Exception(exp)
				Throw New ApplicationException("clsDbPayments.GetDataTable: Error retrieving data from table ""Payments"": " & exp.Message(), exp)
			End Try
			Return dtReturn
		End Using
	End Function

	''' <summary>
	''' Returns every row that passes the mixed filter: LIKE for string values and equality for all
	''' other values, joined with AND.
	''' </summary>
	Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDtPayments
		Using objTrace As New modPerformance.TraceObject
			Dim dtReturn As clsDtPayments

			Try
				Dim lstWHERE As New List(Of String)
				Dim spParam As SqlParameter

				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' A string value with no wildcard characters behaves much like equality under
					' LIKE. Adding "%" or "_" to the value widens the match.
					If TypeOf (spParam.Value) Is String Then
						lstWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & spParam.ParameterName)
					Else
						lstWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
					End If
				Next

				If lstWHERE.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWHERE.ToArray(), " AND ")
				End If
				Using sqlCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					sqlCommand.CommandTimeout = 60
					sqlCommand.Parameters.AddRange(aspParams)
					Using sqlAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
						dtReturn = New clsDtPayments
						sqlAdapter.Fill(dtReturn)
					End Using
				End Using
			Catch exp As Threading.ThreadAbortException
				objTrace.Exception(exp)
				Throw
			Catch exp As Exception
				objTrace.Exception(exp)
				Throw New ApplicationException("clsDbPayments.GetDataTable: Error retrieving data from table ""Payments"": " & exp.Message(), exp)
			End Try
			Return dtReturn
		End Using
	End Function


	Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDtPayments
		Using objTrace As New modPerformance.TraceObject
			Dim dtReturn As clsDtPayments

			Try
				Dim lstWHERE As New List(Of String)
				Dim spParam As SqlParameter

				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					If TypeOf (spParam.Value) Is String Then
						lstWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] LIKE " & spParam.ParameterName)
					Else
						lstWHERE.Add("[" & spParam.ParameterName.Trim(New Char() {"@"}) & "] = " & spParam.ParameterName)
					End If
				Next

				If lstWHERE.Count > 0 Then
					strSQL &= " WHERE " & Join(lstWHERE.ToArray(), " AND ")
				End If
				' This uses the same rule as the other sort methods: an empty strOrderBy falls
				' back to "(SELECT NULL)", and any other text is used verbatim.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using sqlCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					sqlCommand.CommandTimeout = 60
					sqlCommand.Parameters.AddRange(aspParams)
					Using sqlAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
						dtReturn = New clsDtPayments
						sqlAdapter.Fill(dtReturn)
					End Using
				End Using
			Catch exp As Threading.ThreadAbortException
				objTrace.Exception(exp)
				Throw
			Catch exp As Exception
				objTrace.Exception(exp)
				Throw New ApplicationException("clsDbPayments.GetDataTable: Error retrieving data from table ""Payments"": " & exp.Message(), exp)
			End Try
			Return dtReturn
		End Using
	End Function

	''' <summary>
	''' Returns every row whose fldPaymentID equals the given value, as a table. When nothing
	''' matches, the table is empty rather than Nothing.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldPaymentID As Long) As clsDtPayments
		Using objTrace As New modPerformance.TraceObject
			Dim dtReturn As clsDtPayments

			Try
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments] WHERE [fldPaymentID] = @fldPaymentID"

				Using sqlCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					sqlCommand.CommandTimeout = 60

					sqlCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
					Using sqlAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
						dtReturn = New clsDtPayments
						sqlAdapter.Fill(dtReturn)
					End Using
				End Using
			Catch exp As Threading.ThreadAbortException
				objTrace.Exception(exp)
				Throw
			Catch exp As Exception
				objTrace.Exception(exp)
				Throw New ApplicationException("clsDbPayments.GetDataTable: Error retrieving data from table ""Payments"": " & exp.Message(), exp)
			End Try
			Return dtReturn
		End Using
	End Function

	''' <summary>
	''' Filters on the ID and then orders the rows. The ORDER BY text is appended after the fixed
	''' WHERE clause in a single string.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldPaymentID As Long) As clsDtPayments
		Using objTrace As New modPerformance.TraceObject
			Dim dtReturn As clsDtPayments

			Try
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments] WHERE [fldPaymentID] = @fldPaymentID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using sqlCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					sqlCommand.CommandTimeout = 60

					sqlCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
					Using sqlAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
						dtReturn = New clsDtPayments
						sqlAdapter.Fill(dtReturn)
					End Using
				End Using
			Catch exp As Threading.ThreadAbortException
				objTrace.Exception(exp)
				Throw
			Catch exp As Exception
				objTrace.Exception(exp)
				Throw New ApplicationException("clsDbPayments.GetDataTable: Error retrieving data from table ""Payments"": " & exp.Message(), exp)
			End Try
			Return dtReturn
		End Using
	End Function

	''' <summary>
	''' Fills the typed data set rather than a bare table. Passing "Payments" as the source table
	''' name makes Fill load the data set's table with that name, and it creates such a table if
	''' none exists. A different name would leave the expected table unfilled.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsPayments
		Using objTrace As New modPerformance.TraceObject
			Dim ds As clsDsPayments

			Try
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
				Using sqlCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					sqlCommand.CommandTimeout = 60

					Using sqlAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
						ds = New clsDsPayments
						' The data set is created only after the command and adapter exist. If
						' construction fails, ds is never assigned, and the exception is wrapped
						' before the Return is reached.
						sqlAdapter.Fill(ds, "Payments")
					End Using
				End Using
			Catch exp As Threading.ThreadAbortException
				objTrace.Exception(exp)
				Throw
			Catch exp As Exception
				objTrace.Exception(exp)
				Throw New ApplicationException("clsDbPayments.GetDataSet: Error retrieving data from table ""Payments"": " & exp.Message(), exp)
			End Try
			Return ds
		End Using
	End Function

	''' <summary>
	''' Works like GetDataSet, but appends strOrderBy verbatim to the ORDER BY. An empty or Nothing
	''' value falls back to "(SELECT NULL)", so rows arrive in whatever order the server chooses.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsPayments
		Using objTrace As New modPerformance.TraceObject
			Dim ds As clsDsPayments

			Try
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using sqlCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					sqlCommand.CommandTimeout = 60

					Using sqlAdapter As New SqlClient.SqlDataAdapter(sqlCommand)
						ds = New clsDsPayments
						sqlAdapter.Fill(ds, "Payments")
					End Using
				End Using
			Catch exp As Threading.ThreadAbortException
				objTrace.Exception(exp)
				Throw
			Catch exp As Exception
				objTrace.Exception(exp)
				' Errors carry the GetDataSet name in the message even from this sorting variant.
				' The method name alone does not tell a caller which of the two methods failed.
				Throw New ApplicationException("clsDbPayments.GetDataSet: Error retrieving data from table ""Payments"": " & exp.Message(), exp)
			End Try
			Return ds
		End Using
	End Function

End Class

' Reads rows of the Payments table from SQL Server into the typed containers clsDrPayments,
' clsDtPayments and clsDsPayments. Each shared method builds a SELECT of the same five columns. It
' may add a WHERE clause built from SqlParameter names and an ORDER BY tail, then opens its own
' connection from g_strConnectionString and lets a SqlDataAdapter fill a new container. The
' methods share no state beyond that global string, so they can be called in any order, and each
' call queries the database again. Failures other than thread aborts go to the trace object and
' are rethrown as ApplicationException with the original as inner exception.
Imports System.Data.SqlClient

Imports GalneVan.modGlobals
Imports GalneVan.clsDbPayments

Partial Public NotInheritable Class clsDbPayments

#Region " Static Table Select Methods "

	''' <summary>
	''' Returns a strongly-types Data row
	''' </summary>
	''' <param name="lngfldPaymentID">Selection Criteria (ColumnType: INTEGER)</param>
	''' <returns>clsDrPayments Data row</returns>
	Friend Shared Function GetDataRow(ByVal lngfldPaymentID As Long) As clsDrPayments

		' The trace object spans the whole body, so its Using disposes it whether the method
		' returns or throws. Every catch below passes the exception to pt.Exception before it
		' leaves the method.
		Using pt As New modPerformance.TraceObject

			' Starts as Nothing, so an id with no matching row returns Nothing rather than an
			' empty row, and callers must test for it.
			Dim dr As clsDrPayments = Nothing

			Try
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments] WHERE [fldPaymentID] = @fldPaymentID"
				Using sqlConn As New SqlConnection(g_strConnectionString)
					sqlConn.Open()
					Using sqlComm As New SqlCommand(strSQL, sqlConn)
						' Sixty seconds replaces the SqlCommand default of 30. Every method in
						' this class uses the same value.
						sqlComm.CommandTimeout = 60
						' AddWithValue infers SqlDbType.BigInt from the Long argument. The name
						' must match the @fldPaymentID placeholder in strSQL exactly, or execution
						' fails and is wrapped below.
						sqlComm.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
						Using da As New SqlDataAdapter(sqlComm)
							Using dt As New clsDtPayments
								' The connection is already open, so Fill uses it as it is and
								' leaves it open. It adds one row to dt for each result row.
								da.Fill(dt)
								' Only the first row is kept; if several rows share the id the
								' rest are dropped, and no rows leaves dr as Nothing. DirectCast
								' relies on clsDtPayments producing clsDrPayments rows and throws
								' InvalidCastException otherwise, which the general catch wraps.
								If dt.Rows.Count > 0 Then dr = DirectCast(dt.Rows(0), clsDrPayments)
							End Using
						End Using
					End Using
					' Close runs only on the success path. If an exception occurs, the enclosing
					' Using still disposes and so closes the connection.
					sqlConn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				' This clause must stay ahead of the general one, which would also match a thread
				' abort. Here the abort is rethrown unchanged instead of being wrapped in
				' ApplicationException.
				pt.Exception(ex)
				Throw
			Catch ex As Exception
				pt.Exception(ex)
				' Wraps everything else, including exceptions raised deliberately inside the Try.
				' For example, a command timeout yields this method prefix, the quoted table name,
				' then the driver's own message, with ex kept as InnerException so its stack trace
				' survives.
				Throw New ApplicationException("clsDbPayments.GetDataRow: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try

			' Return sits inside pt's Using, so the trace object is disposed after the result has
			' been chosen.
			Return dr

		End Using

	End Function

	''' <summary>
	''' Returns a strongly-typed DataTable
	''' </summary>
	''' <returns>clsDtPayments Data table</returns>
	''' <remarks>Selects all data from the database</remarks>
	Friend Shared Function GetDataTable() As clsDtPayments

		Using pt As New modPerformance.TraceObject

			Dim dt As clsDtPayments

			Try
				' No filter is applied, so the whole table is loaded. An empty table yields an
				' empty clsDtPayments, never Nothing.
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
				Using sqlConn As New SqlConnection(g_strConnectionString)
					sqlConn.Open()
					Using sqlComm As New SqlCommand(strSQL, sqlConn)
						sqlComm.CommandTimeout = 60
						Using da As New SqlDataAdapter(sqlComm)
							' The table is created inside the adapter block but not disposed,
							' because it is the return value and the caller owns it from here on.
							dt = New clsDtPayments
							da.Fill(dt)
						End Using
					End Using
					sqlConn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				pt.Exception(ex)
				Throw
			Catch ex As Exception
				pt.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataTable: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try

			' Reached only when no exception was thrown, so dt is always assigned at this point.
			Return dt

		End Using

	End Function

	''' <summary>
	''' Returns a strongly-typed DataTable
    ''' </summary>
    ''' <param name="strOrderBy">Sort order for select, i.e.: "`col1` DESC, `col2` ASC"</param>
	''' <returns>clsDtPayments Data table</returns>
	''' <remarks>Selects all data from the database</remarks>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtPayments

		Using pt As New modPerformance.TraceObject

			Dim dt As clsDtPayments

			Try
				' strOrderBy is appended verbatim and must be a T-SQL sort list, e.g.
				' "[fldPaymentDescription] ASC". Otherwise the statement fails and is reported as
				' ApplicationException.
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using sqlConn As New SqlConnection(g_strConnectionString)
					sqlConn.Open()
					Using sqlComm As New SqlCommand(strSQL, sqlConn)
						sqlComm.CommandTimeout = 60
						Using da As New SqlDataAdapter(sqlComm)
							dt = New clsDtPayments
							da.Fill(dt)
						End Using
					End Using
					sqlConn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				pt.Exception(ex)
				Throw
			Catch ex As Exception
				pt.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataTable: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try

			Return dt

		End Using

	End Function

	''' <summary>
	''' Returns a strongly-typed DataTable
	''' </summary>
	''' <returns>clsDtPayments Data table</returns>
	''' <remarks>Selects all data from the database that matches selection criteria</remarks>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As clsDtPayments

		Using pt As New modPerformance.TraceObject

			Dim dt As clsDtPayments

			Try
				' Collects one predicate per parameter. The column in each predicate is taken from
				' the parameter name, so each name must equal a column name once the @ is removed.
				Dim lstParams As New List(Of String)
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
				Dim sp As SqlParameter
				' With no arguments the loop does nothing, no WHERE is added and every row is
				' returned. If Nothing is passed as the array itself, For Each throws
				' NullReferenceException, which the general catch wraps.
				For Each sp In aspParams
					' This check throws inside the Try, so the caller sees it wrapped. For
					' example, a parameter named fldPaymentActive surfaces as an
					' ApplicationException whose message starts with the method prefix and ends
					' with "Parameter name missing leading '@'. Parameter: fldPaymentActive".
					If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					' Trim strips @ from both ends of the name, which is then bracketed as the
					' column. For example, @fldPaymentActive gives [fldPaymentActive] =
					' @fldPaymentActive.
					lstParams.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
				Next
				' Predicates are combined with AND. For example, @fldPaymentActive and
				' @fldPaymentProcess give WHERE [fldPaymentActive] = @fldPaymentActive AND
				' [fldPaymentProcess] = @fldPaymentProcess.
				If lstParams.Count > 0 Then strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
				Using sqlConn As New SqlConnection(g_strConnectionString)
					sqlConn.Open()
					Using sqlComm As New SqlCommand(strSQL, sqlConn)
						sqlComm.CommandTimeout = 60
						' The same parameter objects are attached to the command, so each
						' placeholder written into strSQL finds its value by name.
						sqlComm.Parameters.AddRange(aspParams)
						Using da As New SqlDataAdapter(sqlComm)
							dt = New clsDtPayments
							da.Fill(dt)
						End Using
					End Using
					sqlConn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				pt.Exception(ex)
				Throw
			Catch ex As Exception
				pt.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataTable: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try

			Return dt

		End Using

    End Function

    ''' <summary>
    ''' Returns a strongly-typed DataTable
    ''' </summary>
    ''' <param name="strOrderBy">Sort order for select, i.e.: "`col1` DESC, `col2` ASC"</param>
    ''' <returns>clsDtPayments Data table</returns>
    ''' <remarks>Selects all data from the database that matches selection criteria</remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtPayments

		Using pt As New modPerformance.TraceObject

			Dim dt As clsDtPayments

			Try
				' Builds the same equality filter as the unsorted ParamArray overload; only the
				' ORDER BY tail differs.
				Dim lstParams As New List(Of String)
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
				Dim sp As SqlParameter
				For Each sp In aspParams
					If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					lstParams.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
				Next
				If lstParams.Count > 0 Then strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
				' ORDER BY must follow the WHERE clause, so it is appended only after the filter
				' is built. strOrderBy is inserted exactly as given.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using sqlConn As New SqlConnection(g_strConnectionString)
					sqlConn.Open()
					Using sqlComm As New SqlCommand(strSQL, sqlConn)
						sqlComm.CommandTimeout = 60
						sqlComm.Parameters.AddRange(aspParams)
						Using da As New SqlDataAdapter(sqlComm)
							dt = New clsDtPayments
							da.Fill(dt)
						End Using
					End Using
					sqlConn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				pt.Exception(ex)
				Throw
			Catch ex As Exception
				pt.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataTable: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try

			Return dt

		End Using

	End Function

	''' <summary>
	''' Returns a strongly-typed DataTable
	''' </summary>
	''' <returns>clsDtPayments Data table</returns>
	''' <remarks>
	''' Selects all data from the database that matches selection criteria.
	''' SqlParameters with String values will use LIKE, not =.
	''' </remarks>
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As clsDtPayments

		Using pt As New modPerformance.TraceObject

			Dim dt As clsDtPayments

			Try
				Dim lstParams As New List(Of String)
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
				Dim sp As SqlParameter
				For Each sp In aspParams
					If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					' The operator depends on the runtime type of Value, not on the column or
					' SqlDbType. A String gets LIKE, and anything else, including Nothing or
					' DBNull.Value, gets =.
					If TypeOf sp.Value Is String Then
						' LIKE adds no wildcards, so the caller must put them in the value.
						' "Card%" on @fldPaymentDescription matches descriptions beginning with
						' Card, while "Card" alone matches only that exact text under the column's
						' collation.
						lstParams.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp.ParameterName)
					Else
						lstParams.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
					End If
				Next
				If lstParams.Count > 0 Then strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
				Using sqlConn As New SqlConnection(g_strConnectionString)
					sqlConn.Open()
					Using sqlComm As New SqlCommand(strSQL, sqlConn)
						sqlComm.CommandTimeout = 60
						sqlComm.Parameters.AddRange(aspParams)
						Using da As New SqlDataAdapter(sqlComm)
							dt = New clsDtPayments
							da.Fill(dt)
						End Using
					End Using
					sqlConn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				pt.Exception(ex)
				Throw
			Catch ex As Exception
				pt.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataTable: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try

			Return dt

		End Using

    End Function

	''' <summary>
	''' Returns a strongly-typed DataTable
    ''' </summary>
    ''' <param name="strOrderBy">Sort order for select, i.e.: "`col1` DESC, `col2` ASC"</param>
    ''' <returns>clsDtPayments Data table</returns>
    ''' <remarks>
    ''' Selects all data from the database that matches selection criteria.
	''' SqlParameters with String values will use LIKE, not =.
    ''' </remarks>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtPayments

		Using pt As New modPerformance.TraceObject

			Dim dt As clsDtPayments

			Try
				Dim lstParams As New List(Of String)
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
				Dim sp As SqlParameter
				For Each sp In aspParams
					If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					' The test is made for each parameter separately, so one call can mix LIKE
					' predicates for String values with = predicates for the rest.
					If TypeOf sp.Value Is String Then
						lstParams.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp.ParameterName)
					Else
						lstParams.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
					End If
				Next
				If lstParams.Count > 0 Then strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
				' Example: strOrderBy "[fldPaymentDescription] ASC" with a String
				' @fldPaymentDescription produces ... FROM [Payments] WHERE
				' [fldPaymentDescription] LIKE @fldPaymentDescription ORDER BY
				' [fldPaymentDescription] ASC.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using sqlConn As New SqlConnection(g_strConnectionString)
					sqlConn.Open()
					Using sqlComm As New SqlCommand(strSQL, sqlConn)
						sqlComm.CommandTimeout = 60
						sqlComm.Parameters.AddRange(aspParams)
						Using da As New SqlDataAdapter(sqlComm)
							dt = New clsDtPayments
							da.Fill(dt)
						End Using
					End Using
					sqlConn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				pt.Exception(ex)
				Throw
			Catch ex As Exception
				pt.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataTable: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try

			Return dt

		End Using

	End Function

	''' <summary>
	''' Returns a strongly-typed Data table
	''' </summary>
	''' <param name="lngfldPaymentID">Selection Criteria (ColumnType: INTEGER)</param>
	''' <returns>clsDtPayments Data table</returns>
	''' <remarks>Select all data from the database that matches the passed search criteria.</remarks>
	Friend Shared Function GetDataTable(ByVal lngfldPaymentID As Long) As clsDtPayments

		Using pt As New modPerformance.TraceObject

			Dim dt As clsDtPayments

			Try
				' Same query as GetDataRow, but every matching row is returned in a table, and no
				' match gives an empty table rather than Nothing.
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments] WHERE [fldPaymentID] = @fldPaymentID"
				Using sqlConn As New SqlConnection(g_strConnectionString)
					sqlConn.Open()
					Using sqlComm As New SqlCommand(strSQL, sqlConn)
						sqlComm.CommandTimeout = 60
						sqlComm.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
						Using da As New SqlDataAdapter(sqlComm)
							dt = New clsDtPayments
							da.Fill(dt)
						End Using
					End Using
					sqlConn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				pt.Exception(ex)
				Throw
			Catch ex As Exception
				pt.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataTable: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try

			Return dt

		End Using

	End Function

	''' <summary>
	''' Returns a strongly-typed Data table
    ''' </summary>
    ''' <param name="strOrderBy">Sort order for select, i.e.: "`col1` DESC, `col2` ASC"</param>
	''' <param name="lngfldPaymentID">Selection Criteria (ColumnType: INTEGER)</param>
	''' <returns>clsDtPayments Data table</returns>
	''' <remarks>Select all data from the database that matches the passed search criteria.</remarks>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal lngfldPaymentID As Long) As clsDtPayments

		Using pt As New modPerformance.TraceObject

			Dim dt As clsDtPayments

			Try
				' T-SQL needs an expression after ORDER BY, so an empty or Nothing strOrderBy
				' becomes (SELECT NULL). That constant leaves row order unspecified, but the empty
				' case still yields a statement that parses.
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments] WHERE [fldPaymentID] = @fldPaymentID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using sqlConn As New SqlConnection(g_strConnectionString)
					sqlConn.Open()
					Using sqlComm As New SqlCommand(strSQL, sqlConn)
						sqlComm.CommandTimeout = 60
						sqlComm.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
						Using da As New SqlDataAdapter(sqlComm)
							dt = New clsDtPayments
							da.Fill(dt)
						End Using
					End Using
					sqlConn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				pt.Exception(ex)
				Throw
			Catch ex As Exception
				pt.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataTable: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try

			Return dt

		End Using

	End Function


	''' <summary>
	''' Returns a strongly-types DataSet
	''' </summary>
	''' <returns>clsDsPayments data set</returns>
	''' <remarks>Selects all data from the database</remarks>
	Friend Shared Function GetDataSet() As clsDsPayments

		Using pt As New modPerformance.TraceObject

			Dim ds As clsDsPayments

			Try
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
				Using sqlConn As New SqlConnection(g_strConnectionString)
					sqlConn.Open()
					Using sqlComm As New SqlCommand(strSQL, sqlConn)
						sqlComm.CommandTimeout = 60
						Using da As New SqlDataAdapter(sqlComm)
							ds = New clsDsPayments
							' Fill loads the rows into the DataSet table named Payments, creating
							' a table with that name if clsDsPayments has none. Every DataSet
							' method here uses the same name.
							da.Fill(ds, "Payments")
						End Using
					End Using
					sqlConn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				pt.Exception(ex)
				Throw
			Catch ex As Exception
				pt.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataSet: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try

			Return ds

		End Using

	End Function

	''' <summary>
	''' Returns a strongly-typed DataSet
    ''' </summary>
    ''' <param name="strOrderBy">Sort order for select, i.e.: "`col1` DESC, `col2` ASC"</param>
	''' <returns>clsDsPayments data set</returns>
	''' <remarks>Selects all data from the database</remarks>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsPayments

		Using pt As New modPerformance.TraceObject

			Dim ds As clsDsPayments

			Try
				' Unfiltered DataSet variant: it returns the whole table, sorted by strOrderBy, or
				' in unspecified order when strOrderBy is empty.
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using sqlConn As New SqlConnection(g_strConnectionString)
					sqlConn.Open()
					Using sqlComm As New SqlCommand(strSQL, sqlConn)
						sqlComm.CommandTimeout = 60
						Using da As New SqlDataAdapter(sqlComm)
							ds = New clsDsPayments
							da.Fill(ds, "Payments")
						End Using
					End Using
					sqlConn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				pt.Exception(ex)
				Throw
			Catch ex As Exception
				pt.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataSet: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try

			Return ds

		End Using

	End Function

	''' <summary>
	''' Returns a strongly-typed DataSet
	''' </summary>
	''' <returns>clsDsPayments data set</returns>
	''' <remarks>Selects all data from the database that matches selection criteria</remarks>
	Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDsPayments

		Using pt As New modPerformance.TraceObject

			Dim ds As clsDsPayments

			Try
				' The filter is built exactly as in GetDataTable(ParamArray): one = predicate per
				' parameter, joined with AND, with no WHERE when the list is empty.
				Dim lstParams As New List(Of String)
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
				Dim sp As SqlParameter
				For Each sp In aspParams
					If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					lstParams.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
				Next
				If lstParams.Count > 0 Then strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
				Using sqlConn As New SqlConnection(g_strConnectionString)
					sqlConn.Open()
					Using sqlComm As New SqlCommand(strSQL, sqlConn)
						sqlComm.CommandTimeout = 60
						sqlComm.Parameters.AddRange(aspParams)
						Using da As New SqlDataAdapter(sqlComm)
							ds = New clsDsPayments
							da.Fill(ds, "Payments")
						End Using
					End Using
					sqlConn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				pt.Exception(ex)
				Throw
			Catch ex As Exception
				pt.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataSet: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try

			Return ds

		End Using

	End Function

    ''' <summary>
    ''' Returns a strongly-typed DataSet
    ''' </summary>
    ''' <param name="strOrderBy">Sort order for select, i.e.: "`col1` DESC, `col2` ASC"</param>
    ''' <returns>clsDsPayments data set</returns>
    ''' <remarks>Selects all data from the database that matches selection criteria</remarks>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsPayments

		Using pt As New modPerformance.TraceObject

			Dim ds As clsDsPayments

			Try
				Dim lstParams As New List(Of String)
				' Equality filter plus sort. An empty parameter list returns the whole table in
				' the requested order.
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
				Dim sp As SqlParameter
				For Each sp In aspParams
					If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					lstParams.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
				Next
				If lstParams.Count > 0 Then strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
				' The sort is applied after filtering.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using sqlConn As New SqlConnection(g_strConnectionString)
					sqlConn.Open()
					Using sqlComm As New SqlCommand(strSQL, sqlConn)
						sqlComm.CommandTimeout = 60
						sqlComm.Parameters.AddRange(aspParams)
						Using da As New SqlDataAdapter(sqlComm)
							ds = New clsDsPayments
							da.Fill(ds, "Payments")
						End Using
					End Using
					sqlConn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				pt.Exception(ex)
				Throw
			Catch ex As Exception
				pt.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataSet: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try

			Return ds

		End Using

	End Function

	''' <summary>
	''' Returns a strongly-typed DataSet
	''' </summary>
	''' <returns>clsDsPayments data set</returns>
	''' <remarks>
	''' Selects all data from the database that matches selection criteria.
	''' SqlParameters with String values will use LIKE, not =.
	''' </remarks>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPayments

		Using pt As New modPerformance.TraceObject

			Dim ds As clsDsPayments

			Try
				Dim lstParams As New List(Of String)
				Dim strSQL As String = "SELECT [fldPaymentID], [fldPaymentDescription], [fldPaymentActive], [fldPaymentProcess], [fldPaymentIncludeInTakings] FROM [Payments]"
				Dim sp As SqlParameter
				For Each sp In aspParams
					If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					' DataSet counterpart of GetDataTableLike: String values use LIKE and all
					' other values use =.
					If TypeOf sp.Value Is String Then
						lstParams.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp.ParameterName)
					Else
						lstParams.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
					End If
				Next
				If lstParams.Count > 0 Then strSQL &= " WHERE " & Join(lstParams.ToArray, " AND ")
				Using sqlConn As New SqlConnection(g_strConnectionString)
					sqlConn.Open()
					Using sqlComm As New SqlCommand(strSQL, sqlConn)
						sqlComm.CommandTimeout = 60
						sqlComm.Parameters.AddRange(aspParams)
						Using da As New SqlDataAdapter(sqlComm)
							ds = New clsDsPayments
							da.Fill(ds, "Payments")
						End Using
					End Using
					sqlConn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				pt.Exception(ex)
				Throw
			Catch ex As Exception
				pt.Exception(ex)
				Throw New ApplicationException("clsDbPayments.GetDataSet: Error retrieving data from table ""Payments"": " & ex.Message, ex)
			End Try

			' ds is returned to the caller, who owns it. Every path that reaches this line has
			' assigned it inside the adapter block.
			Return ds

		End Using

    End Function


#End Region

End Class

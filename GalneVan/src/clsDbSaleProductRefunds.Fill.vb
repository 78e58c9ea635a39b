' Loads rows of the SaleProductRefunds table into a caller's DataSet, always into a DataTable
' named SaleProductRefunds, through overloads that differ in how rows are filtered and sorted and
' in which connection runs the query. Each method builds the same four-column SELECT. It then
' optionally appends a WHERE clause built from the parameters' own names and an ORDER BY clause
' vetted by CheckOrderBy8, and runs the result through a SqlDataAdapter. Overloads without a
' connection argument open their own from g_strConnectionString, while the others use the caller's
' connection and, where given, its transaction. Failures are traced through a TraceObject and
' rethrown wrapped in an ApplicationException, except thread aborts, which are rethrown as they
' are.
Imports System.Data.SqlClient
Imports Valtatia.Logging

Partial Public NotInheritable Class clsDbSaleProductRefunds

#Region " Public methods "
	''' <summary>
	''' Pattern search on a new connection, sorted. String criteria use LIKE and others use =, and
	''' strOrderBy must be a column list.
	''' </summary>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
		' The TraceObject spans the whole method so that both catch blocks below can record the
		' exception on it before it leaves.
		Using oTraceObj = New TraceObject()
			Try
				Dim strSQL As String
				Dim sp As SqlParameter
				Dim aswhere As New List(Of String)

				'Create a SQL statement
				strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

				'Add parameters to the SELECT statement
				For Each sp In aspParams
					' Each parameter name doubles as the column name, so the leading '@' is
					' required: stripping it yields the column, and the full name still matches
					' the placeholder in the SQL. A name without it throws here, before any
					' connection is opened, and the general catch below wraps that exception too.
					If (Not sp.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)

					' The choice follows the runtime type of Value, not the parameter's declared
					' DbType. A String value gives LIKE, so the caller supplies any % or _
					' wildcards, and any other value gives =. For example, @SaleID = 5 and
					' @RefundReason = "Dam%" give [SaleID] = @SaleID AND [RefundReason] LIKE
					' @RefundReason.
					If TypeOf sp.Value Is String Then
						' Trim removes '@' from both ends of the name, so "@RefundReason" becomes
						' the column RefundReason.
						aswhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp.ParameterName)
					Else
						aswhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
					End If
				Next

				' An empty parameter array leaves the WHERE clause out, so every row of the table
				' is returned.
				If aswhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aswhere.ToArray, " AND ")
				End If

				' ORDER BY must come after WHERE in SQL, so it is appended last. A null or empty
				' strOrderBy still yields a valid clause through CheckOrderBy8, and text that
				' fails the check throws before the connection is opened.
				strSQL &= " ORDER BY " & CheckOrderBy8(strOrderBy)

				'Retrieve the data
				Using cnPOS As New SqlConnection(g_strConnectionString)
					' This connection is opened and disposed within the method, so it lives only
					' for this one query and cannot take part in any transaction the caller holds.
					cnPOS.Open()

					Using cmPOS As New SqlCommand(strSQL, cnPOS)
						' Sixty seconds, twice the SqlCommand default of 30, is how long the query
						' may run before it is cancelled with a timeout error.
						cmPOS.CommandTimeout = 60
						' The caller's SqlParameter objects are attached to this command itself,
						' and this method never removes them again. Because a SqlParameter can
						' belong to only one parameter collection, callers should pass new
						' parameter objects on each call.
						cmPOS.Parameters.AddRange(aspParams)

						Using daPOS As New SqlDataAdapter(cmPOS)
							' Fill creates the SaleProductRefunds table on first use and appends
							' to it on later calls. Calling twice on one DataSet therefore
							' accumulates rows, unless the table has a primary key, in which case
							' matching rows are refreshed instead.
							daPOS.Fill(dsDataSet, "SaleProductRefunds")
						End Using
					End Using

					cnPOS.Close()
				End Using

			Catch thrd As System.Threading.ThreadAbortException
				' Thread aborts get their own catch so that they are traced and rethrown unchanged
				' rather than wrapped in the ApplicationException below.
				oTraceObj.Exception(thrd)
				Throw
			Catch exp As Exception
				oTraceObj.Exception(exp)
				' The original exception is kept as InnerException and its message is appended, so
				' callers see both the table name and the underlying SQL Server error text.
				Throw New ApplicationException("clsDbSaleProductRefunds.Fill: Error retrieving data from table ""SaleProductRefunds"": " & exp.Message, exp)
			End Try
		End Using
	End Sub

	''' <summary>Returns all database records whose ID's match the provided values.</summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal intSaleProductRefundID As Integer)
		Using oTraceObj = New TraceObject()
			Try
				Dim strSQL As String

				'Create a SQL statement
				strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"
				' A missing id is not an error: Fill simply adds no rows to the DataSet.
				strSQL &= " WHERE [SaleProductRefundID] = @SaleProductRefundID"

				'Retrieve the data
				Using cnPOS As New SqlConnection(g_strConnectionString)
					cnPOS.Open()

					Using cmPOS As New SqlCommand(strSQL, cnPOS)
						cmPOS.CommandTimeout = 60
						' AddWithValue infers SqlDbType.Int from the Integer argument, so the id
						' travels as a typed parameter value rather than as text spliced into the
						' SQL.
						cmPOS.Parameters.AddWithValue("@SaleProductRefundID", intSaleProductRefundID)

						Using daPOS As New SqlDataAdapter(cmPOS)
							daPOS.Fill(dsDataSet, "SaleProductRefunds")
						End Using
					End Using

					cnPOS.Close()
				End Using

			Catch thrd As System.Threading.ThreadAbortException
				oTraceObj.Exception(thrd)
				Throw
			Catch exp As Exception
				oTraceObj.Exception(exp)
				Throw New ApplicationException("clsDbSaleProductRefunds.Fill: Error retrieving data from table ""SaleProductRefunds"": " & exp.Message, exp)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Loads the record with the given id on a new connection, sorted by strOrderBy, which still
	''' has to pass CheckOrderBy8.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal intSaleProductRefundID As Integer)
		Using oTraceObj = New TraceObject()
			Try
				Dim strSQL As String

				'Create a SQL statement
				strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"
				strSQL &= " WHERE [SaleProductRefundID] = @SaleProductRefundID"
				' The ORDER BY only affects results when several rows share the id, but the clause
				' is still checked, so an invalid strOrderBy throws even then.
				strSQL &= " ORDER BY " & CheckOrderBy8(strOrderBy)

				'Retrieve the data
				Using cnPOS As New SqlConnection(g_strConnectionString)
					cnPOS.Open()

					Using cmPOS As New SqlCommand(strSQL, cnPOS)
						cmPOS.CommandTimeout = 60
						' The id is bound exactly as in the matching Fill overload; only the
						' appended ORDER BY differs.
						cmPOS.Parameters.AddWithValue("@SaleProductRefundID", intSaleProductRefundID)

						Using daPOS As New SqlDataAdapter(cmPOS)
							daPOS.Fill(dsDataSet, "SaleProductRefunds")
						End Using
					End Using

					cnPOS.Close()
				End Using

			Catch thrd As System.Threading.ThreadAbortException
				oTraceObj.Exception(thrd)
				Throw
			Catch exp As Exception
				oTraceObj.Exception(exp)
				Throw New ApplicationException("clsDbSaleProductRefunds.Fill: Error retrieving data from table ""SaleProductRefunds"": " & exp.Message, exp)
			End Try
		End Using
	End Sub

	''' <summary>Returns all database records.</summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
		Using oTraceObj = New TraceObject()
			Try
				Dim strSQL As String

				'Create a SQL statement
				strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

				'Retrieve the data
				Using cmPOS As New SqlCommand(strSQL, scConnection)
					cmPOS.CommandTimeout = 60

					' The command runs on the caller's connection, which this method never
					' disposes. If the connection is closed, SqlDataAdapter.Fill opens it for this
					' call and closes it again afterwards; if it is already open, it is left open.
					Using daPOS As New SqlDataAdapter(cmPOS)
						daPOS.Fill(dsDataSet, "SaleProductRefunds")
					End Using
				End Using

			Catch thrd As System.Threading.ThreadAbortException
				oTraceObj.Exception(thrd)
				Throw
			Catch exp As Exception
				oTraceObj.Exception(exp)
				Throw New ApplicationException("clsDbSaleProductRefunds.Fill: Error retrieving data from table ""SaleProductRefunds"": " & exp.Message, exp)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Returns every row on the caller's connection, ordered by strOrderBy once CheckOrderBy8
	''' accepts it; with no ORDER BY text, the order of rows is unspecified.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
		Using oTraceObj = New TraceObject()
			Try
				Dim strSQL As String

				'Create a SQL statement
				strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"
				strSQL &= " ORDER BY " & CheckOrderBy8(strOrderBy)

				'Retrieve the data
				Using cmPOS As New SqlCommand(strSQL, scConnection)
					cmPOS.CommandTimeout = 60

					Using daPOS As New SqlDataAdapter(cmPOS)
						daPOS.Fill(dsDataSet, "SaleProductRefunds")
					End Using
				End Using

			Catch thrd As System.Threading.ThreadAbortException
				oTraceObj.Exception(thrd)
				Throw
			Catch exp As Exception
				oTraceObj.Exception(exp)
				Throw New ApplicationException("clsDbSaleProductRefunds.Fill: Error retrieving data from table ""SaleProductRefunds"": " & exp.Message, exp)
			End Try
		End Using
	End Sub

	''' <summary>Returns all database records who meet the search criteria.</summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		Using oTraceObj = New TraceObject()
			Try
				Dim strSQL As String
				Dim sp As SqlParameter
				Dim aswhere As New List(Of String)

				'Create a SQL statement
				strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

				'Add parameters to the SELECT statement
				For Each sp In aspParams
					If (Not sp.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)

					' Unlike the Like overloads, every criterion here uses =, even for String
					' values, so a % in a string is matched literally rather than as a wildcard.
					aswhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
				Next

				If aswhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aswhere.ToArray, " AND ")
				End If

				'Retrieve the data
				Using cmPOS As New SqlCommand(strSQL, scConnection)
					cmPOS.CommandTimeout = 60
					' The same one-collection rule for SqlParameter objects applies here: pass new
					' parameter objects for each call.
					cmPOS.Parameters.AddRange(aspParams)

					Using daPOS As New SqlDataAdapter(cmPOS)
						daPOS.Fill(dsDataSet, "SaleProductRefunds")
					End Using
				End Using

			Catch thrd As System.Threading.ThreadAbortException
				oTraceObj.Exception(thrd)
				Throw
			Catch exp As Exception
				oTraceObj.Exception(exp)
				Throw New ApplicationException("clsDbSaleProductRefunds.Fill: Error retrieving data from table ""SaleProductRefunds"": " & exp.Message, exp)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Exact-match search on the caller's connection, combining the WHERE clause of the matching
	''' Fill overload with the ORDER BY clause of FillSort.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		Using oTraceObj = New TraceObject()
			Try
				Dim strSQL As String
				Dim sp As SqlParameter
				Dim aswhere As New List(Of String)

				'Create a SQL statement
				strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

				'Add parameters to the SELECT statement
				For Each sp In aspParams
					If (Not sp.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)

					aswhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
				Next

				If aswhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aswhere.ToArray, " AND ")
				End If

				' The WHERE text goes first and the ORDER BY text last; appending them in the
				' other order would produce SQL that fails to parse.
				strSQL &= " ORDER BY " & CheckOrderBy8(strOrderBy)

				'Retrieve the data
				Using cmPOS As New SqlCommand(strSQL, scConnection)
					cmPOS.CommandTimeout = 60
					cmPOS.Parameters.AddRange(aspParams)

					Using daPOS As New SqlDataAdapter(cmPOS)
						daPOS.Fill(dsDataSet, "SaleProductRefunds")
					End Using
				End Using

			Catch thrd As System.Threading.ThreadAbortException
				oTraceObj.Exception(thrd)
				Throw
			Catch exp As Exception
				oTraceObj.Exception(exp)
				Throw New ApplicationException("clsDbSaleProductRefunds.Fill: Error retrieving data from table ""SaleProductRefunds"": " & exp.Message, exp)
			End Try
		End Using
	End Sub

	''' <summary>Returns all database records who meet the search criteria.</summary>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		Using oTraceObj = New TraceObject()
			Try
				Dim strSQL As String
				Dim sp As SqlParameter
				Dim aswhere As New List(Of String)

				'Create a SQL statement
				strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

				'Add parameters to the SELECT statement
				For Each sp In aspParams
					If (Not sp.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)

					' A String criterion without wildcards behaves like =, except that LIKE still
					' treats %, _ and [ inside the value as pattern characters.
					If TypeOf sp.Value Is String Then
						aswhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp.ParameterName)
					Else
						aswhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
					End If
				Next

				' With no criteria, no WHERE clause is added and the LIKE logic never runs, so the
				' whole table is loaded.
				If aswhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aswhere.ToArray, " AND ")
				End If

				'Retrieve the data
				Using cmPOS As New SqlCommand(strSQL, scConnection)
					cmPOS.CommandTimeout = 60
					cmPOS.Parameters.AddRange(aspParams)

					Using daPOS As New SqlDataAdapter(cmPOS)
						daPOS.Fill(dsDataSet, "SaleProductRefunds")
					End Using
				End Using

			Catch thrd As System.Threading.ThreadAbortException
				oTraceObj.Exception(thrd)
				Throw
			Catch exp As Exception
				oTraceObj.Exception(exp)
				Throw New ApplicationException("clsDbSaleProductRefunds.Fill: Error retrieving data from table ""SaleProductRefunds"": " & exp.Message, exp)
			End Try
		End Using
	End Sub
	''' <summary>
	''' The same pattern search as FillLike on the caller's connection, with an ORDER BY clause from
	''' CheckOrderBy8 added after the WHERE clause.
	''' </summary>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
		Using oTraceObj = New TraceObject()
			Try
				Dim strSQL As String
				Dim sp As SqlParameter
				Dim aswhere As New List(Of String)

				'Create a SQL statement
				strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

				'Add parameters to the SELECT statement
				For Each sp In aspParams
					If (Not sp.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)

					If TypeOf sp.Value Is String Then
						aswhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp.ParameterName)
					Else
						aswhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
					End If
				Next

				If aswhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aswhere.ToArray, " AND ")
				End If

				' The ORDER BY clause is checked only after every parameter name has passed the
				' '@' test, so a bad name is reported ahead of a bad sort clause.
				strSQL &= " ORDER BY " & CheckOrderBy8(strOrderBy)

				'Retrieve the data
				Using cmPOS As New SqlCommand(strSQL, scConnection)
					cmPOS.CommandTimeout = 60
					cmPOS.Parameters.AddRange(aspParams)

					Using daPOS As New SqlDataAdapter(cmPOS)
						daPOS.Fill(dsDataSet, "SaleProductRefunds")
					End Using
				End Using

			Catch thrd As System.Threading.ThreadAbortException
				oTraceObj.Exception(thrd)
				Throw
			Catch exp As Exception
				oTraceObj.Exception(exp)
				Throw New ApplicationException("clsDbSaleProductRefunds.Fill: Error retrieving data from table ""SaleProductRefunds"": " & exp.Message, exp)
			End Try
		End Using
	End Sub

	''' <summary>Returns all database records whose ID's match the provided values.</summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal intSaleProductRefundID As Integer)
		Using oTraceObj = New TraceObject()
			Try
				Dim strSQL As String

				'Create a SQL statement
				strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"
				' The id lookup uses the caller's connection, so the open-and-close behaviour of
				' SqlDataAdapter.Fill described above applies here too.
				strSQL &= " WHERE [SaleProductRefundID] = @SaleProductRefundID"

				'Retrieve the data
				Using cmPOS As New SqlCommand(strSQL, scConnection)
					cmPOS.CommandTimeout = 60
					cmPOS.Parameters.AddWithValue("@SaleProductRefundID", intSaleProductRefundID)

					Using daPOS As New SqlDataAdapter(cmPOS)
						daPOS.Fill(dsDataSet, "SaleProductRefunds")
					End Using
				End Using

			Catch thrd As System.Threading.ThreadAbortException
				oTraceObj.Exception(thrd)
				Throw
			Catch exp As Exception
				oTraceObj.Exception(exp)
				Throw New ApplicationException("clsDbSaleProductRefunds.Fill: Error retrieving data from table ""SaleProductRefunds"": " & exp.Message, exp)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Loads the rows matching one id on the caller's connection, sorted by the vetted strOrderBy.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal intSaleProductRefundID As Integer)
		Using oTraceObj = New TraceObject()
			Try
				Dim strSQL As String

				'Create a SQL statement
				strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"
				strSQL &= " WHERE [SaleProductRefundID] = @SaleProductRefundID"
				strSQL &= " ORDER BY " & CheckOrderBy8(strOrderBy)

				'Retrieve the data
				Using cmPOS As New SqlCommand(strSQL, scConnection)
					cmPOS.CommandTimeout = 60
					cmPOS.Parameters.AddWithValue("@SaleProductRefundID", intSaleProductRefundID)

					Using daPOS As New SqlDataAdapter(cmPOS)
						daPOS.Fill(dsDataSet, "SaleProductRefunds")
					End Using
				End Using

			Catch thrd As System.Threading.ThreadAbortException
				oTraceObj.Exception(thrd)
				Throw
			Catch exp As Exception
				oTraceObj.Exception(exp)
				Throw New ApplicationException("clsDbSaleProductRefunds.Fill: Error retrieving data from table ""SaleProductRefunds"": " & exp.Message, exp)
			End Try
		End Using
	End Sub

	''' <summary>Returns all database records.</summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
		Using oTraceObj = New TraceObject()
			Try
				Dim strSQL As String

				'Create a SQL statement
				strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

				'Retrieve the data
				Using cmPOS As New SqlCommand(strSQL, scConnection, stTransaction)
					cmPOS.CommandTimeout = 60

					' The transaction must be the one pending on scConnection: SqlClient rejects a
					' command on a connection with an open local transaction unless that
					' transaction is set on the command. Reading through the transaction lets the
					' query see rows it has written but not yet committed.
					Using daPOS As New SqlDataAdapter(cmPOS)
						daPOS.Fill(dsDataSet, "SaleProductRefunds")
					End Using
				End Using

			Catch thrd As System.Threading.ThreadAbortException
				oTraceObj.Exception(thrd)
				Throw
			Catch exp As Exception
				oTraceObj.Exception(exp)
				Throw New ApplicationException("clsDbSaleProductRefunds.Fill: Error retrieving data from table ""SaleProductRefunds"": " & exp.Message, exp)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Loads every row through the caller's connection and transaction, sorted by the vetted
	''' strOrderBy.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)
		Using oTraceObj = New TraceObject()
			Try
				Dim strSQL As String

				'Create a SQL statement
				strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"
				strSQL &= " ORDER BY " & CheckOrderBy8(strOrderBy)

				'Retrieve the data
				Using cmPOS As New SqlCommand(strSQL, scConnection, stTransaction)
					cmPOS.CommandTimeout = 60

					Using daPOS As New SqlDataAdapter(cmPOS)
						daPOS.Fill(dsDataSet, "SaleProductRefunds")
					End Using
				End Using

			Catch thrd As System.Threading.ThreadAbortException
				oTraceObj.Exception(thrd)
				Throw
			Catch exp As Exception
				oTraceObj.Exception(exp)
				Throw New ApplicationException("clsDbSaleProductRefunds.Fill: Error retrieving data from table ""SaleProductRefunds"": " & exp.Message, exp)
			End Try
		End Using
	End Sub

	''' <summary>Returns all database records who meet the search criteria.</summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
		Using oTraceObj = New TraceObject()
			Try
				Dim strSQL As String
				Dim sp As SqlParameter
				Dim aswhere As New List(Of String)

				'Create a SQL statement
				strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

				'Add parameters to the SELECT statement
				For Each sp In aspParams
					If (Not sp.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)

					' Exact-match criteria only, as in the other non-Like overloads; string values
					' get no wildcard handling.
					aswhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
				Next

				If aswhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aswhere.ToArray, " AND ")
				End If

				'Retrieve the data
				Using cmPOS As New SqlCommand(strSQL, scConnection, stTransaction)
					cmPOS.CommandTimeout = 60
					' The parameters join the transaction-bound command, so their values are read
					' under that transaction's view of the table.
					cmPOS.Parameters.AddRange(aspParams)

					Using daPOS As New SqlDataAdapter(cmPOS)
						daPOS.Fill(dsDataSet, "SaleProductRefunds")
					End Using
				End Using

			Catch thrd As System.Threading.ThreadAbortException
				oTraceObj.Exception(thrd)
				Throw
			Catch exp As Exception
				oTraceObj.Exception(exp)
				Throw New ApplicationException("clsDbSaleProductRefunds.Fill: Error retrieving data from table ""SaleProductRefunds"": " & exp.Message, exp)
			End Try
		End Using
	End Sub
	''' <summary>
	''' Exact-match search inside the caller's transaction, sorted. It builds the same WHERE and
	''' ORDER BY text as the connection-only FillSort overload.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
		Using oTraceObj = New TraceObject()
			Try
				Dim strSQL As String
				Dim sp As SqlParameter
				Dim aswhere As New List(Of String)

				'Create a SQL statement
				strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

				'Add parameters to the SELECT statement
				For Each sp In aspParams
					If (Not sp.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)

					aswhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
				Next

				If aswhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aswhere.ToArray, " AND ")
				End If

				strSQL &= " ORDER BY " & CheckOrderBy8(strOrderBy)

				'Retrieve the data
				Using cmPOS As New SqlCommand(strSQL, scConnection, stTransaction)
					cmPOS.CommandTimeout = 60
					cmPOS.Parameters.AddRange(aspParams)

					Using daPOS As New SqlDataAdapter(cmPOS)
						daPOS.Fill(dsDataSet, "SaleProductRefunds")
					End Using
				End Using

			Catch thrd As System.Threading.ThreadAbortException
				oTraceObj.Exception(thrd)
				Throw
			Catch exp As Exception
				oTraceObj.Exception(exp)
				Throw New ApplicationException("clsDbSaleProductRefunds.Fill: Error retrieving data from table ""SaleProductRefunds"": " & exp.Message, exp)
			End Try
		End Using
	End Sub

	''' <summary>Returns all database records who meet the search criteria.</summary>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
		Using oTraceObj = New TraceObject()
			Try
				Dim strSQL As String
				Dim sp As SqlParameter
				Dim aswhere As New List(Of String)

				'Create a SQL statement
				strSQL = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

				'Add parameters to the SELECT statement
				For Each sp In aspParams
					If (Not sp.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)

					' The LIKE or = choice is made per parameter, so one call can mix pattern and
					' exact criteria, all joined with AND.
					If TypeOf sp.Value Is String Then
						aswhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sp.ParameterName)
					Else
						aswhere.Add("[" & sp.ParameterName.Trim(New Char() {"@"c}) & "] = " & sp.ParameterName)
					End If
				Next

				If aswhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aswhere.ToArray, " AND ")
				End If

				'Retrieve the data
				Using cmPOS As New SqlCommand(strSQL, scConnection, stTransaction)
					cmPOS.CommandTimeout = 60
					' Parameters are attached only after the SQL text is complete. Their names
					' must match the placeholders written above, which holds because both come
					' from the same ParameterName.
					cmPOS.Parameters.AddRange(aspParams)

					Using daPOS As New SqlDataAdapter(cmPOS)
						daPOS.Fill(dsDataSet, "SaleProductRefunds")
					End Using
				End Using

			Catch thrd As System.Threading.ThreadAbortException
				oTraceObj.Exception(thrd)
				Throw
			Catch exp As Exception
				oTraceObj.Exception(exp)
				Throw New ApplicationException("clsDbSaleProductRefunds.Fill: Error retrieving data from table ""SaleProductRefunds"": " & exp.Message, exp)
			End Try
		End Using
	End Sub
#End Region

	''' <summary>Rejects ORDER BY clauses containing characters other than column names, separators and sort keywords.</summary>
	Private Shared Function CheckOrderBy8(ByVal strOrderBy As String) As String
		' Null or empty gives (SELECT NULL), a sort in no set order, so that " ORDER BY " is not
		' left bare.
		If String.IsNullOrEmpty(strOrderBy) Then Return "(SELECT NULL)"

		' The ORDER BY text is joined into the SQL as text rather than passed as a parameter,
		' so only comma-separated column names, each optionally bracketed or dotted and followed
		' by ASC or DESC, are let through. "[SaleID] DESC, RefundReason" passes. A quote,
		' semicolon, dash, parenthesis or other word throws.
		If Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
			' The rejected text is echoed in this message, and the calling method's catch block
			' wraps this exception again as the inner exception of its own ApplicationException.
			Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
		End If

		' The accepted string is returned unchanged, so column names keep the caller's spelling,
		' brackets and ASC or DESC keywords.
		Return strOrderBy
	End Function

End Class

' Loads rows of the SalesPayments table into a caller-supplied DataSet, always into a DataTable
' named SalesPayments, through overloads that differ in how the filter, the sort and the
' connection are supplied. Filtered overloads turn each SqlParameter into a condition on the
' column named by the parameter without its '@', joined with AND; the Like variants compare string
' values with LIKE instead of equality. Overloads without a connection argument open and close
' their own from g_strConnectionString, while the rest run on the caller's connection and, where
' given, its transaction. Every failure except a thread abort is traced and rethrown wrapped in an
' ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSalesPayments

	''' <summary>
	''' Filtered and sorted load on a private connection, so the caller needs no open connection or
	''' transaction; an empty strOrderBy still yields valid SQL.
	''' </summary>
	Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, ParamArray aspParams() As SqlParameter)

		' The trace object spans the whole body so it is disposed on both the success and the
		' failure path, and each catch hands it the exception before rethrowing.
		Using latTrace As New modPerformance.TraceObject()

			Try

				Dim strSelectSQL As String
				Dim aspParam As SqlParameter
				Dim strWhereClauses As New List(Of String)

				'Build SQL to fill the record set

				strSelectSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"

				' Each parameter becomes one equality test; for example @fldSaleID = 7 and
				' @fldPaymentID = 2 produce "WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] =
				' @fldPaymentID", in the order the parameters were passed.
				For Each aspParam In aspParams
					' The name doubles as the placeholder in the SQL, so it must carry the '@'.
					' This exception is raised inside the Try, so the caller receives it wrapped
					' by the general catch below, with the message after the standard prefix.
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					' Trim("@") removes '@' from both ends, and the remaining name is used
					' verbatim as the column, so a name that matches no SalesPayments column makes
					' the query fail at execution.
					strWhereClauses.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
				Next

				' With no parameters no WHERE is added and the whole table is loaded.
				If (strWhereClauses.Count > 0) Then
					strSelectSQL &= " WHERE " & Join(strWhereClauses.ToArray, " AND ")
				End If

				' The sort text is appended exactly as given, for example "fldPaymentID DESC".
				strSelectSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'Fill the record set

				Using scConnection As New SqlConnection(g_strConnectionString)
					' The connection is opened here rather than left to the adapter, and it stays
					' open until the Close below or, on an error path, until the Using disposes
					' it.
					scConnection.Open()
					Using scCommand As New SqlCommand(strSelectSQL, scConnection)
						' Timeout is in seconds, doubling the SqlCommand default of 30.
						scCommand.CommandTimeout = 60
						' The caller's own parameter objects are attached, not copies; SqlClient
						' rejects a parameter that is still contained in another command's
						' collection, so each call needs parameter objects not attached elsewhere.
						scCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							' Fill creates the SalesPayments table from the result columns if it
							' is absent, otherwise adds rows to it; if that table has a primary
							' key, incoming rows with matching keys update the existing rows
							' instead of duplicating them.
							sdaAdapter.Fill(dsDataSet, "SalesPayments")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch exThreadAbort As Threading.ThreadAbortException
				latTrace.Exception(exThreadAbort)
				'This is thrown to abort the thread so let it continue...
				Throw

			Catch exAny As Exception
				' Any other error, including the parameter-name check above, is rethrown with the
				' original as InnerException; the message prefix names Fill for every overload, so
				' the stack trace, not the text, identifies which overload failed.
				latTrace.Exception(exAny)
				Throw New ApplicationException("clsDbSalesPayments.Fill: Error retrieving data from table ""SalesPayments"": " & exAny.Message, exAny)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Pattern-matching load on a private connection with no ORDER BY, so the row order is whatever
	''' the server returns.
	''' </summary>
	Friend Shared Sub FillLike(dsDataSet As DataSet, ParamArray aspParams() As SqlParameter)

		Using latTrace As New modPerformance.TraceObject()

			Try

				Dim strSelectSQL As String
				Dim aspParam As SqlParameter
				Dim strWhereClauses As New List(Of String)

				'Build SQL to fill the record set

				strSelectSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"

				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					' Only a value whose runtime type is String takes the LIKE form, and the
					' caller supplies any wildcards; for example the value "12%" matches entries
					' beginning with 12, while a value with no %, _ or [ behaves like an equality
					' test.
					If TypeOf aspParam.Value Is String Then
						strWhereClauses.Add("[" & aspParam.ParameterName.Trim("@") & "] LIKE " & aspParam.ParameterName)
					Else
						' Numbers, dates, Nothing and DBNull all fall through to plain equality,
						' so to pattern-match a non-text column the value must be passed as a
						' String.
						strWhereClauses.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
					End If
				Next

				If (strWhereClauses.Count > 0) Then
					strSelectSQL &= " WHERE " & Join(strWhereClauses.ToArray, " AND ")
				End If

				'Fill the record set

				Using scConnection As New SqlConnection(g_strConnectionString)
					' Same lifetime as in the other private-connection overloads: open here,
					' closed below or disposed on error.
					scConnection.Open()
					Using scCommand As New SqlCommand(strSelectSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							sdaAdapter.Fill(dsDataSet, "SalesPayments")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch exThreadAbort As Threading.ThreadAbortException
				latTrace.Exception(exThreadAbort)
				'This is thrown to abort the thread so let it continue...
				Throw

			Catch exAny As Exception
				latTrace.Exception(exAny)
				' Wrapped with the same Fill prefix although the failing method is FillLike.
				Throw New ApplicationException("clsDbSalesPayments.Fill: Error retrieving data from table ""SalesPayments"": " & exAny.Message, exAny)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Combines the LIKE and equality rules of FillLike with the sort of FillSort, on a private
	''' connection.
	''' </summary>
	Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, ParamArray aspParams() As SqlParameter)

		Using latTrace As New modPerformance.TraceObject()

			Try

				Dim strSelectSQL As String
				Dim aspParam As SqlParameter
				Dim strWhereClauses As New List(Of String)

				'Build SQL to fill the record set

				strSelectSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"

				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					If TypeOf aspParam.Value Is String Then
						strWhereClauses.Add("[" & aspParam.ParameterName.Trim("@") & "] LIKE " & aspParam.ParameterName)
					Else
						strWhereClauses.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
					End If
				Next

				If (strWhereClauses.Count > 0) Then
					strSelectSQL &= " WHERE " & Join(strWhereClauses.ToArray, " AND ")
				End If

				' ORDER BY goes after the WHERE; when no sort is given, "(SELECT NULL)" satisfies
				' the syntax without imposing any order, so the two paths share one code shape.
				strSelectSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'Fill the record set

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSelectSQL, scConnection)
						scCommand.CommandTimeout = 60
						' As in the other filtered overloads, the caller's parameter objects
						' become owned by this command's collection.
						scCommand.Parameters.AddRange(aspParams)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							sdaAdapter.Fill(dsDataSet, "SalesPayments")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch exThreadAbort As Threading.ThreadAbortException
				latTrace.Exception(exThreadAbort)
				'This is thrown to abort the thread so let it continue...
				Throw

			Catch exAny As Exception
				latTrace.Exception(exAny)
				Throw New ApplicationException("clsDbSalesPayments.Fill: Error retrieving data from table ""SalesPayments"": " & exAny.Message, exAny)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Loads the row or rows matching one sale and payment pair on a private connection; the filter
	''' text is fixed, so no parameter-name checks are needed.
	''' </summary>
	Friend Shared Sub Fill(dsDataSet As DataSet, lngfldSaleID As Long, lngfldPaymentID As Long)

		Using latTrace As New modPerformance.TraceObject()

			Try

				'Build SQL to fill the record set

				Dim strSelectSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments] WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID"

				'Fill the record set

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSelectSQL, scConnection)
						scCommand.CommandTimeout = 60
						' AddWithValue infers the SQL type from the Long argument, giving BigInt
						' parameters.
						scCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
						scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							' Called twice with the same DataSet, this appends again unless the
							' SalesPayments table has a primary key to merge on.
							sdaAdapter.Fill(dsDataSet, "SalesPayments")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch exThreadAbort As Threading.ThreadAbortException
				latTrace.Exception(exThreadAbort)
				'This is thrown to abort the thread so let it continue...
				Throw

			Catch exAny As Exception
				latTrace.Exception(exAny)
				Throw New ApplicationException("clsDbSalesPayments.Fill: Error retrieving data from table ""SalesPayments"": " & exAny.Message, exAny)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Same pair lookup as the Fill overload above, with the caller's sort text appended directly
	''' after the WHERE.
	''' </summary>
	Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, lngfldSaleID As Long, lngfldPaymentID As Long)

		Using latTrace As New modPerformance.TraceObject()

			Try

				'Build SQL to fill the record set

				Dim strSelectSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments] WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'Fill the record set

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using scCommand As New SqlCommand(strSelectSQL, scConnection)
						scCommand.CommandTimeout = 60
						scCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
						scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
						Using sdaAdapter As New SqlDataAdapter(scCommand)
							sdaAdapter.Fill(dsDataSet, "SalesPayments")
						End Using
					End Using
					scConnection.Close()
				End Using

			Catch exThreadAbort As Threading.ThreadAbortException
				latTrace.Exception(exThreadAbort)
				'This is thrown to abort the thread so let it continue...
				Throw

			Catch exAny As Exception
				latTrace.Exception(exAny)
				Throw New ApplicationException("clsDbSalesPayments.Fill: Error retrieving data from table ""SalesPayments"": " & exAny.Message, exAny)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Loads the whole table on the caller's connection; this method neither opens nor closes it,
	''' so ownership of the connection stays with the caller.
	''' </summary>
	Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection)

		Using latTrace As New modPerformance.TraceObject()

			Try

				Dim strSelectSQL As String

				'Build SQL to fill the record set

				strSelectSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"

				'Fill the record set

				Using scCommand As New SqlCommand(strSelectSQL, scConnection)
					scCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						' Fill opens a closed connection itself and closes it again afterwards,
						' while an already open connection is left open, so the caller may pass
						' either state.
						sdaAdapter.Fill(dsDataSet, "SalesPayments")
					End Using
				End Using

			Catch exThreadAbort As Threading.ThreadAbortException
				latTrace.Exception(exThreadAbort)
				'This is thrown to abort the thread so let it continue...
				Throw

			Catch exAny As Exception
				latTrace.Exception(exAny)
				Throw New ApplicationException("clsDbSalesPayments.Fill: Error retrieving data from table ""SalesPayments"": " & exAny.Message, exAny)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Unfiltered, sorted load on the caller's connection; the connection state rules of the
	''' overload above apply.
	''' </summary>
	Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection)

		Using latTrace As New modPerformance.TraceObject()

			Try

				Dim strSelectSQL As String

				'Build SQL to fill the record set

				strSelectSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'Fill the record set

				Using scCommand As New SqlCommand(strSelectSQL, scConnection)
					scCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "SalesPayments")
					End Using
				End Using

			Catch exThreadAbort As Threading.ThreadAbortException
				latTrace.Exception(exThreadAbort)
				'This is thrown to abort the thread so let it continue...
				Throw

			Catch exAny As Exception
				latTrace.Exception(exAny)
				Throw New ApplicationException("clsDbSalesPayments.Fill: Error retrieving data from table ""SalesPayments"": " & exAny.Message, exAny)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Equality-filtered load on the caller's connection, with no transaction set on the command.
	''' </summary>
	Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)

		Using latTrace As New modPerformance.TraceObject()

			Try

				Dim strSelectSQL As String
				Dim aspParam As SqlParameter
				Dim strWhereClauses As New List(Of String)

				'Build SQL to fill the record set

				strSelectSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"

				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					strWhereClauses.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
				Next

				If (strWhereClauses.Count > 0) Then
					strSelectSQL &= " WHERE " & Join(strWhereClauses.ToArray, " AND ")
				End If

				'Fill the record set

				Using scCommand As New SqlCommand(strSelectSQL, scConnection)
					scCommand.CommandTimeout = 60
					' The parameters join this command's collection; callers reusing one set of
					' parameter objects across calls must ensure they are no longer attached
					' elsewhere.
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "SalesPayments")
					End Using
				End Using

			Catch exThreadAbort As Threading.ThreadAbortException
				latTrace.Exception(exThreadAbort)
				'This is thrown to abort the thread so let it continue...
				Throw

			Catch exAny As Exception
				latTrace.Exception(exAny)
				Throw New ApplicationException("clsDbSalesPayments.Fill: Error retrieving data from table ""SalesPayments"": " & exAny.Message, exAny)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Equality-filtered and sorted load on the caller's connection, building WHERE first and ORDER
	''' BY second.
	''' </summary>
	Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)

		Using latTrace As New modPerformance.TraceObject()

			Try

				Dim strSelectSQL As String
				Dim aspParam As SqlParameter
				Dim strWhereClauses As New List(Of String)

				'Build SQL to fill the record set

				strSelectSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"

				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					strWhereClauses.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
				Next

				If (strWhereClauses.Count > 0) Then
					strSelectSQL &= " WHERE " & Join(strWhereClauses.ToArray, " AND ")
				End If

				' An empty or Nothing sort falls back to "(SELECT NULL)", so callers may omit
				' ordering without breaking the statement.
				strSelectSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'Fill the record set

				Using scCommand As New SqlCommand(strSelectSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "SalesPayments")
					End Using
				End Using

			Catch exThreadAbort As Threading.ThreadAbortException
				latTrace.Exception(exThreadAbort)
				'This is thrown to abort the thread so let it continue...
				Throw

			Catch exAny As Exception
				latTrace.Exception(exAny)
				Throw New ApplicationException("clsDbSalesPayments.Fill: Error retrieving data from table ""SalesPayments"": " & exAny.Message, exAny)

			End Try

		End Using

	End Sub


	''' <summary>
	''' Pattern-matching load on the caller's connection, following the same String-versus-equality
	''' split as the private-connection FillLike.
	''' </summary>
	Friend Shared Sub FillLike(dsDataSet As DataSet, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)

		Using latTrace As New modPerformance.TraceObject()

			Try

				Dim strSelectSQL As String
				Dim aspParam As SqlParameter
				Dim strWhereClauses As New List(Of String)

				'Build SQL to fill the record set

				strSelectSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"

				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					' The choice depends on the value's runtime type, so a parameter whose value
					' is assigned later, or left Nothing, gets an equality test.
					If TypeOf aspParam.Value Is String Then
						strWhereClauses.Add("[" & aspParam.ParameterName.Trim("@") & "] LIKE " & aspParam.ParameterName)
					Else
						strWhereClauses.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
					End If
				Next

				If (strWhereClauses.Count > 0) Then
					strSelectSQL &= " WHERE " & Join(strWhereClauses.ToArray, " AND ")
				End If

				'Fill the record set

				Using scCommand As New SqlCommand(strSelectSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "SalesPayments")
					End Using
				End Using

			Catch exThreadAbort As Threading.ThreadAbortException
				latTrace.Exception(exThreadAbort)
				'This is thrown to abort the thread so let it continue...
				Throw

			Catch exAny As Exception
				latTrace.Exception(exAny)
				Throw New ApplicationException("clsDbSalesPayments.Fill: Error retrieving data from table ""SalesPayments"": " & exAny.Message, exAny)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Pattern-matching, sorted load on the caller's connection; no transaction is attached to the
	''' command.
	''' </summary>
	Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, ParamArray aspParams() As SqlParameter)

		Using latTrace As New modPerformance.TraceObject()

			Try

				Dim strSelectSQL As String
				Dim aspParam As SqlParameter
				Dim strWhereClauses As New List(Of String)

				'Build SQL to fill the record set

				strSelectSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"

				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					If TypeOf aspParam.Value Is String Then
						strWhereClauses.Add("[" & aspParam.ParameterName.Trim("@") & "] LIKE " & aspParam.ParameterName)
					Else
						strWhereClauses.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
					End If
				Next

				If (strWhereClauses.Count > 0) Then
					strSelectSQL &= " WHERE " & Join(strWhereClauses.ToArray, " AND ")
				End If

				strSelectSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'Fill the record set

				Using scCommand As New SqlCommand(strSelectSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "SalesPayments")
					End Using
				End Using

			Catch exThreadAbort As Threading.ThreadAbortException
				latTrace.Exception(exThreadAbort)
				'This is thrown to abort the thread so let it continue...
				Throw

			Catch exAny As Exception
				latTrace.Exception(exAny)
				Throw New ApplicationException("clsDbSalesPayments.Fill: Error retrieving data from table ""SalesPayments"": " & exAny.Message, exAny)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Sale and payment pair lookup on the caller's connection, with BigInt parameters inferred
	''' from the Long arguments.
	''' </summary>
	Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, lngfldSaleID As Long, lngfldPaymentID As Long)

		Using latTrace As New modPerformance.TraceObject()

			Try

				'Build SQL to fill the record set

				Dim strSelectSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments] WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID"

				'Fill the record set

				Using scCommand As New SqlCommand(strSelectSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
					scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "SalesPayments")
					End Using
				End Using

			Catch exThreadAbort As Threading.ThreadAbortException
				latTrace.Exception(exThreadAbort)
				'This is thrown to abort the thread so let it continue...
				Throw

			Catch exAny As Exception
				latTrace.Exception(exAny)
				Throw New ApplicationException("clsDbSalesPayments.Fill: Error retrieving data from table ""SalesPayments"": " & exAny.Message, exAny)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Sorted pair lookup on the caller's connection; the sort text is appended after the fixed
	''' WHERE.
	''' </summary>
	Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, lngfldSaleID As Long, lngfldPaymentID As Long)

		Using latTrace As New modPerformance.TraceObject()

			Try

				'Build SQL to fill the record set

				Dim strSelectSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments] WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'Fill the record set

				Using scCommand As New SqlCommand(strSelectSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
					scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "SalesPayments")
					End Using
				End Using

			Catch exThreadAbort As Threading.ThreadAbortException
				latTrace.Exception(exThreadAbort)
				'This is thrown to abort the thread so let it continue...
				Throw

			Catch exAny As Exception
				latTrace.Exception(exAny)
				Throw New ApplicationException("clsDbSalesPayments.Fill: Error retrieving data from table ""SalesPayments"": " & exAny.Message, exAny)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Whole-table load inside the caller's transaction; SqlClient refuses to run a command on a
	''' connection with a pending local transaction unless the command carries that transaction,
	''' which is why these overloads exist.
	''' </summary>
	Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction)

		Using latTrace As New modPerformance.TraceObject()

			Try

				Dim strSelectSQL As String

				'Build SQL to fill the record set

				strSelectSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"

				'Fill the record set

				Using scCommand As New SqlCommand(strSelectSQL, scConnection, stTransaction)
					' The transaction must belong to scConnection, and the read sees that
					' transaction's uncommitted changes.
					scCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "SalesPayments")
					End Using
				End Using

			Catch exThreadAbort As Threading.ThreadAbortException
				latTrace.Exception(exThreadAbort)
				'This is thrown to abort the thread so let it continue...
				Throw

			Catch exAny As Exception
				latTrace.Exception(exAny)
				Throw New ApplicationException("clsDbSalesPayments.Fill: Error retrieving data from table ""SalesPayments"": " & exAny.Message, exAny)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Sorted whole-table load inside the caller's transaction, with the same connection and
	''' transaction requirements as the overload above.
	''' </summary>
	Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction)

		Using latTrace As New modPerformance.TraceObject()

			Try

				Dim strSelectSQL As String

				'Build SQL to fill the record set

				strSelectSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				'Fill the record set

				Using scCommand As New SqlCommand(strSelectSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "SalesPayments")
					End Using
				End Using

			Catch exThreadAbort As Threading.ThreadAbortException
				latTrace.Exception(exThreadAbort)
				'This is thrown to abort the thread so let it continue...
				Throw

			Catch exAny As Exception
				latTrace.Exception(exAny)
				Throw New ApplicationException("clsDbSalesPayments.Fill: Error retrieving data from table ""SalesPayments"": " & exAny.Message, exAny)

			End Try

		End Using

	End Sub

	''' <summary>
	''' Equality-filtered load inside the caller's transaction; there is no Like or Sort form of
	''' this transactional overload.
	''' </summary>
	Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter)

		Using latTrace As New modPerformance.TraceObject()

			Try

				Dim strSelectSQL As String
				Dim aspParam As SqlParameter
				Dim strWhereClauses As New List(Of String)

				'Build SQL to fill the record set

				strSelectSQL = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] FROM [SalesPayments]"

				For Each aspParam In aspParams
					If Not aspParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					End If
					strWhereClauses.Add("[" & aspParam.ParameterName.Trim("@") & "] = " & aspParam.ParameterName)
				Next

				If (strWhereClauses.Count > 0) Then
					strSelectSQL &= " WHERE " & Join(strWhereClauses.ToArray, " AND ")
				End If

				'Fill the record set

				Using scCommand As New SqlCommand(strSelectSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					' Attached parameters follow the same single-collection ownership rule as in
					' the other filtered overloads.
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						sdaAdapter.Fill(dsDataSet, "SalesPayments")
					End Using
				End Using

			Catch exThreadAbort As Threading.ThreadAbortException
				latTrace.Exception(exThreadAbort)
				'This is thrown to abort the thread so let it continue...
				Throw

			Catch exAny As Exception
				latTrace.Exception(exAny)
				' A failed read is wrapped but the transaction is left untouched; committing or
				' rolling back stays with the caller.
				Throw New ApplicationException("clsDbSalesPayments.Fill: Error retrieving data from table ""SalesPayments"": " & exAny.Message, exAny)

			End Try

		End Using

	End Sub

End Class

' Loads rows of the PosPaymentsTransaction table into data sets through a family of shared
' overloads that differ in where the connection comes from, how rows are filtered and whether they
' are sorted. Each overload builds one SELECT of the same thirteen columns. Filters come from
' SqlParameter arrays: each parameter name, minus its '@', becomes a column name, and the
' conditions are joined with AND. The Like variants match string values with LIKE. Sort text must
' pass one fixed pattern before it is appended. Overloads without a connection argument open their
' own from g_strConnectionString, and every failure is traced through TraceObject and then
' rethrown.
Option Explicit On
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosPaymentsTransaction

	''' <summary>
	''' Returns a new data set holding the rows that match all given parameters, running on the
	''' caller's connection and inside the caller's transaction; string values match with LIKE and
	''' other values with equality. With no parameters the statement has no WHERE and returns every
	''' row.
	''' </summary>
	Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDsPosPaymentsTransaction

		' The trace object wraps the whole body, so both catch blocks below can report the failure
		' before the exception leaves the method.
		Using tc As New TraceObject ' Set up the trace
			Try

				' Define the sql statement
				Dim strSql As String

				' Define the where clause
				Dim aWhere As New List(Of String)
				' Each parameter name doubles as a column name, so callers must name parameters
				' after real columns of PosPaymentsTransaction or the query fails at the server.
				For Each spParam As SqlParameter In aspParams
					' This check runs before any SQL is built, so one bad name rejects the whole
					' call; the ApplicationException thrown here is caught below and wrapped
					' again.
					If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' Trim strips '@' from both ends, so "@TransactionRef" with the String value
					' "AB%" gives "[TransactionRef] LIKE @TransactionRef", while
					' "@TransactionSaleID" with the Integer 42 gives "[TransactionSaleID] =
					' @TransactionSaleID". Wildcards only take effect if the caller puts them in
					' the value.
					If TypeOf spParam.Value Is String Then aWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName) Else aWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				' Build the sql
				strSql = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded]" & _
				" FROM [PosPaymentsTransaction]"

				' Conditions are ANDed, so two parameters produce "WHERE [A] = @A AND [B] LIKE
				' @B"; an empty list leaves the statement unfiltered.
				If aWhere.Count > 0 Then strSql &= " WHERE " & Join(aWhere.ToArray, " AND ")

				' Load the datatable
				Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
					' The command carries stTransaction because SqlClient refuses to run a command
					' on a connection with a pending transaction unless that transaction is set on
					' the command. The timeout is sixty seconds, after which the command throws
					' and the error is wrapped below.
					cmCommand.CommandTimeout = 60

					' Add parameters
					cmCommand.Parameters.AddRange(aspParams)

					Using daAdapter As New SqlDataAdapter(cmCommand)
						' A fresh data set is created on every call, so results never mix with
						' earlier rows, unlike the Fill overloads, which add rows to a data set
						' the caller supplies.
						Dim dsDataSet As New clsDsPosPaymentsTransaction
						' Fill opens the connection itself if it is closed and closes it again
						' afterwards; a connection that is already open is left open.
						daAdapter.Fill(dsDataSet, "PosPaymentsTransaction")
						Return dsDataSet
					End Using

				End Using

			Catch oEx As System.Threading.ThreadAbortException
				' Thread aborts are traced and rethrown unchanged rather than wrapped.
				tc.Exception(oEx)
				Throw

			Catch oEx As Exception
				tc.Exception(oEx)
				' Every other failure, including the parameter-name check, becomes an
				' ApplicationException that appends the original message and keeps the original as
				' InnerException.
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetRecord: Error retrieving data from table ""PosPaymentsTransaction"": " & oEx.Message, oEx)

			End Try
		End Using

	End Function

	''' <summary>
	''' Loads every row of the table into the caller's data set over a connection opened from
	''' g_strConnectionString. Rows go into the table named PosPaymentsTransaction, which the
	''' adapter creates if it is absent; if that table already holds rows, new rows are appended, or
	''' merged by key when the table has a primary key.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet)

		Using tc As New TraceObject ' Set up the trace
			Try

				' Define the sql statement
				Dim strSql As String

				' Build the sql
				strSql = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded]" & _
					" FROM [PosPaymentsTransaction]"

				' Load the datatable
				Using cnConnection As New SqlConnection(g_strConnectionString)
					' The connection is opened explicitly for this one command, and the Using
					' block still disposes of it if Fill throws before Close is reached.
					cnConnection.Open()

					Using cmCommand As New SqlCommand(strSql, cnConnection)
						cmCommand.CommandTimeout = 60
						Using daAdapter As New SqlDataAdapter(cmCommand)
							daAdapter.Fill(dsDataSet, "PosPaymentsTransaction")
						End Using
					End Using

					' The connection is closed explicitly at the end of the Using block; disposal
					' would also close it.
					cnConnection.Close()
				End Using

			Catch oEx As System.Threading.ThreadAbortException
				' As in the other overloads, an abort is only traced here and is not wrapped.
				tc.Exception(oEx)
				Throw

			Catch oEx As Exception
				tc.Exception(oEx)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.Fill: Error retrieving data from table ""PosPaymentsTransaction"": " & oEx.Message, oEx)

			End Try
		End Using

	End Sub

	''' <summary>
	''' Works like the parameterless Fill, but appends an ORDER BY built from strOrderBy once that
	''' text has passed the pattern check.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)

		' The pattern accepts one or more comma-separated items. Each item is a bare word or a
		' bracketed name that may contain spaces, optionally dotted such as [t].[TransactionRef],
		' and optionally followed by ASC or DESC in any case. So "[TransactionTimestamp] desc,
		' TransactionRef" passes, while "LEN(TransactionRef)" or an empty string fails and throws
		' before any connection opens.
		Using tc As New TraceObject ' Set up the trace
			Try

				' Define the sql statement
				Dim strSql As String

				' Only plain column lists may be used for sorting
				If Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)

				' Build the sql
				strSql = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded]" & _
					" FROM [PosPaymentsTransaction]" & _
					" ORDER BY " & strOrderBy

				' Load the datatable
				Using cnConnection As New SqlConnection(g_strConnectionString)
					' The connection is opened only after the sort text has been validated and the
					' statement built.
					cnConnection.Open()

					Using cmCommand As New SqlCommand(strSql, cnConnection)
						cmCommand.CommandTimeout = 60
						Using daAdapter As New SqlDataAdapter(cmCommand)
							daAdapter.Fill(dsDataSet, "PosPaymentsTransaction")
						End Using
					End Using

					cnConnection.Close()
				End Using

			Catch oEx As System.Threading.ThreadAbortException
				tc.Exception(oEx)
				Throw

			Catch oEx As Exception
				tc.Exception(oEx)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.Fill: Error retrieving data from table ""PosPaymentsTransaction"": " & oEx.Message, oEx)

			End Try
		End Using

	End Sub

	''' <summary>
	''' Fills the data set with rows whose columns equal every parameter's value, over an owned
	''' connection. Unlike FillLike, strings are compared with "=" too, so "AB%" matches only that
	''' literal text.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams As SqlParameter())

		Using tc As New TraceObject ' Set up the trace
			Try

				' Define the sql statement
				Dim strSql As String

				' Define the where clause
				Dim aWhere As New List(Of String)
				For Each spParam As SqlParameter In aspParams
					If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' For example, "@TransactionSaleID" yields "[TransactionSaleID] =
					' @TransactionSaleID", which binds to the parameter added to the command
					' below.
					aWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				' Build the sql
				strSql = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded]" & _
					" FROM [PosPaymentsTransaction]"

				' With no parameters this overload behaves like the parameterless Fill.
				If aWhere.Count > 0 Then strSql &= " WHERE " & Join(aWhere.ToArray, " AND ")

				' Load the datatable
				Using cnConnection As New SqlConnection(g_strConnectionString)
					cnConnection.Open()

					Using cmCommand As New SqlCommand(strSql, cnConnection)
						cmCommand.CommandTimeout = 60

						' Add parameters
						cmCommand.Parameters.AddRange(aspParams)

						Using daAdapter As New SqlDataAdapter(cmCommand)
							' The same parameter objects that built the WHERE text are bound to
							' the command, so names and placeholders always line up.
							daAdapter.Fill(dsDataSet, "PosPaymentsTransaction")
						End Using

					End Using

					cnConnection.Close()
				End Using

			Catch oEx As System.Threading.ThreadAbortException
				tc.Exception(oEx)
				Throw

			Catch oEx As Exception
				tc.Exception(oEx)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.Fill: Error retrieving data from table ""PosPaymentsTransaction"": " & oEx.Message, oEx)

			End Try
		End Using

	End Sub

	''' <summary>
	''' Combines equality filtering with sorting over an owned connection; the sort text is checked
	''' after the WHERE text is built, but still before the connection opens.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams As SqlParameter())

		Using tc As New TraceObject ' Set up the trace
			Try

				' Define the sql statement
				Dim strSql As String

				' Define the where clause
				Dim aWhere As New List(Of String)
				For Each spParam As SqlParameter In aspParams
					If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					aWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				' Build the sql
				strSql = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded]" & _
					" FROM [PosPaymentsTransaction]"

				If aWhere.Count > 0 Then strSql &= " WHERE " & Join(aWhere.ToArray, " AND ")
				' For example, one parameter "@TransactionSaleID" with the sort
				' "TransactionTimestamp DESC" ends the statement with "WHERE [TransactionSaleID] =
				' @TransactionSaleID ORDER BY TransactionTimestamp DESC".
				If Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)
				' ORDER BY has to follow the WHERE clause, so this append must stay after the
				' WHERE append.
				strSql &= " ORDER BY " & strOrderBy

				' Load the datatable
				Using cnConnection As New SqlConnection(g_strConnectionString)
					cnConnection.Open()

					Using cmCommand As New SqlCommand(strSql, cnConnection)
						cmCommand.CommandTimeout = 60

						' Add parameters
						cmCommand.Parameters.AddRange(aspParams)

						Using daAdapter As New SqlDataAdapter(cmCommand)
							daAdapter.Fill(dsDataSet, "PosPaymentsTransaction")
						End Using

					End Using

					cnConnection.Close()
				End Using

			Catch oEx As System.Threading.ThreadAbortException
				tc.Exception(oEx)
				Throw

			Catch oEx As Exception
				tc.Exception(oEx)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.Fill: Error retrieving data from table ""PosPaymentsTransaction"": " & oEx.Message, oEx)

			End Try
		End Using

	End Sub

	''' <summary>
	''' Fills over an owned connection, matching String-valued parameters with LIKE and all others
	''' with equality, with the same column-name and '@' rules as GetRecordLike.
	''' </summary>
	Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams As SqlParameter())

		Using tc As New TraceObject ' Set up the trace
			Try

				' Define the sql statement
				Dim strSql As String

				' Define the where clause
				Dim aWhere As New List(Of String)
				For Each spParam As SqlParameter In aspParams
					If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' The test checks the runtime Value, not the parameter's SqlDbType, so any
					' String value gets LIKE, and a parameter whose Value is Nothing or a number
					' gets "=".
					If TypeOf spParam.Value Is String Then aWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName) Else aWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				' Build the sql
				strSql = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded]" & _
					" FROM [PosPaymentsTransaction]"

				' Mixed types combine freely, such as "[TransactionRef] LIKE @TransactionRef AND
				' [TransactionSaleID] = @TransactionSaleID".
				If aWhere.Count > 0 Then strSql &= " WHERE " & Join(aWhere.ToArray, " AND ")

				' Load the datatable
				Using cnConnection As New SqlConnection(g_strConnectionString)
					cnConnection.Open()

					Using cmCommand As New SqlCommand(strSql, cnConnection)
						cmCommand.CommandTimeout = 60

						' Add parameters
						cmCommand.Parameters.AddRange(aspParams)

						Using daAdapter As New SqlDataAdapter(cmCommand)
							daAdapter.Fill(dsDataSet, "PosPaymentsTransaction")
						End Using

					End Using

					cnConnection.Close()
				End Using

			Catch oEx As System.Threading.ThreadAbortException
				tc.Exception(oEx)
				Throw

			Catch oEx As Exception
				tc.Exception(oEx)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.Fill: Error retrieving data from table ""PosPaymentsTransaction"": " & oEx.Message, oEx)

			End Try
		End Using

	End Sub

	''' <summary>
	''' Works like FillLike, with a validated ORDER BY appended after the WHERE clause.
	''' </summary>
	Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams As SqlParameter())

		Using tc As New TraceObject ' Set up the trace
			Try

				' Define the sql statement
				Dim strSql As String

				' Define the where clause
				Dim aWhere As New List(Of String)
				For Each spParam As SqlParameter In aspParams
					If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf spParam.Value Is String Then aWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName) Else aWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				' Build the sql
				strSql = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded]" & _
					" FROM [PosPaymentsTransaction]"

				If aWhere.Count > 0 Then strSql &= " WHERE " & Join(aWhere.ToArray, " AND ")
				' The same sort pattern as in FillSort applies; a rejected sort throws before the
				' connection opens, even when the filter text is valid.
				If Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)
				strSql &= " ORDER BY " & strOrderBy

				' Load the datatable
				Using cnConnection As New SqlConnection(g_strConnectionString)
					cnConnection.Open()

					Using cmCommand As New SqlCommand(strSql, cnConnection)
						cmCommand.CommandTimeout = 60

						' Add parameters
						cmCommand.Parameters.AddRange(aspParams)

						Using daAdapter As New SqlDataAdapter(cmCommand)
							' Sorting is done by the server, so the rows are added to the
							' DataTable in ORDER BY order.
							daAdapter.Fill(dsDataSet, "PosPaymentsTransaction")
						End Using

					End Using

					cnConnection.Close()
				End Using

			Catch oEx As System.Threading.ThreadAbortException
				tc.Exception(oEx)
				Throw

			Catch oEx As Exception
				tc.Exception(oEx)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.Fill: Error retrieving data from table ""PosPaymentsTransaction"": " & oEx.Message, oEx)

			End Try
		End Using

	End Sub

	''' <summary>
	''' Fills the data set over an owned connection with the rows whose TransactionGuid equals the
	''' given value, using a fixed WHERE clause instead of a parameter array.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal guidTransactionGuid As Guid)

		Using tc As New TraceObject ' Set up the trace
			Try

				' Define the sql statement
				Dim strSql As String

				' Build the sql
				strSql = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded]" & _
					" FROM [PosPaymentsTransaction]" & _
					" WHERE [TransactionGuid] = @TransactionGuid"

				' Load the datatable
				Using cnConnection As New SqlConnection(g_strConnectionString)
					cnConnection.Open()

					Using cmCommand As New SqlCommand(strSql, cnConnection)
						cmCommand.CommandTimeout = 60
						' AddWithValue infers the UniqueIdentifier type from the Guid argument, so
						' no explicit SqlDbType is needed.
						cmCommand.Parameters.AddWithValue("@TransactionGuid", guidTransactionGuid)

						Using daAdapter As New SqlDataAdapter(cmCommand)
							daAdapter.Fill(dsDataSet, "PosPaymentsTransaction")
						End Using

					End Using

					cnConnection.Close()
				End Using

			Catch oEx As System.Threading.ThreadAbortException
				tc.Exception(oEx)
				Throw

			Catch oEx As Exception
				tc.Exception(oEx)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.Fill: Error retrieving data from table ""PosPaymentsTransaction"": " & oEx.Message, oEx)

			End Try
		End Using

	End Sub

	''' <summary>
	''' Filters on TransactionGuid as the Guid overload of Fill does, and appends a validated ORDER
	''' BY.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal guidTransactionGuid As Guid)

		Using tc As New TraceObject ' Set up the trace
			Try

				' Define the sql statement
				Dim strSql As String

				' Only plain column lists may be used for sorting
				If Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)

				' Build the sql
				strSql = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded]" & _
					" FROM [PosPaymentsTransaction]" & _
					" WHERE [TransactionGuid] = @TransactionGuid" & _
					" ORDER BY " & strOrderBy

				' Load the datatable
				Using cnConnection As New SqlConnection(g_strConnectionString)
					cnConnection.Open()

					Using cmCommand As New SqlCommand(strSql, cnConnection)
						cmCommand.CommandTimeout = 60
						' The parameter name must match the @TransactionGuid placeholder in the
						' fixed WHERE text.
						cmCommand.Parameters.AddWithValue("@TransactionGuid", guidTransactionGuid)

						Using daAdapter As New SqlDataAdapter(cmCommand)
							daAdapter.Fill(dsDataSet, "PosPaymentsTransaction")
						End Using

					End Using

					cnConnection.Close()
				End Using

			Catch oEx As System.Threading.ThreadAbortException
				tc.Exception(oEx)
				Throw

			Catch oEx As Exception
				tc.Exception(oEx)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.Fill: Error retrieving data from table ""PosPaymentsTransaction"": " & oEx.Message, oEx)

			End Try
		End Using

	End Sub


	''' <summary>
	''' Fills all rows over the caller's connection, which this method neither opens nor closes. The
	''' adapter opens it for the duration of Fill if it is closed. No transaction is attached, so if
	''' the caller has a transaction pending on this connection, SqlClient refuses to run the
	''' command.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)

		Using tc As New TraceObject ' Set up the trace
			Try

				' Define the sql statement
				Dim strSql As String

				' Build the sql
				strSql = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded]" & _
					" FROM [PosPaymentsTransaction]"

				' Load the datatable
				Using cmCommand As New SqlCommand(strSql, scConnection)
					cmCommand.CommandTimeout = 60
					Using daAdapter As New SqlDataAdapter(cmCommand)
						' Because the connection belongs to the caller, nothing here disposes of
						' it; only the command and the adapter are released.
						daAdapter.Fill(dsDataSet, "PosPaymentsTransaction")
					End Using
				End Using

			Catch oEx As System.Threading.ThreadAbortException
				tc.Exception(oEx)
				Throw

			Catch oEx As Exception
				tc.Exception(oEx)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.Fill: Error retrieving data from table ""PosPaymentsTransaction"": " & oEx.Message, oEx)

			End Try
		End Using

	End Sub

	''' <summary>
	''' Sorted variant over the caller's connection; the same pattern check runs before the command
	''' is created.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)

		Using tc As New TraceObject ' Set up the trace
			Try

				' Define the sql statement
				Dim strSql As String

				' Only plain column lists may be used for sorting
				If Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)

				' Build the sql
				strSql = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded]" & _
					" FROM [PosPaymentsTransaction]" & _
					" ORDER BY " & strOrderBy

				' Load the datatable
				Using cmCommand As New SqlCommand(strSql, scConnection)
					cmCommand.CommandTimeout = 60
					Using daAdapter As New SqlDataAdapter(cmCommand)
						daAdapter.Fill(dsDataSet, "PosPaymentsTransaction")
					End Using
				End Using

			Catch oEx As System.Threading.ThreadAbortException
				tc.Exception(oEx)
				Throw

			Catch oEx As Exception
				tc.Exception(oEx)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.Fill: Error retrieving data from table ""PosPaymentsTransaction"": " & oEx.Message, oEx)

			End Try
		End Using

	End Sub

	''' <summary>
	''' Equality-filtered variant over the caller's connection; the connection rules are those of
	''' the connection-only Fill, and the parameter rules are those of the parameter-array Fill.
	''' </summary>
	Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter())

		Using tc As New TraceObject ' Set up the trace
			Try

				' Define the sql statement
				Dim strSql As String

				' Define the where clause
				Dim aWhere As New List(Of String)
				For Each spParam As SqlParameter In aspParams
					If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					aWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				' Build the sql
				strSql = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded]" & _
					" FROM [PosPaymentsTransaction]"

				' With an empty parameter array the statement has no WHERE, and every row is
				' loaded over the supplied connection.
				If aWhere.Count > 0 Then strSql &= " WHERE " & Join(aWhere.ToArray, " AND ")

				' Load the datatable
				Using cmCommand As New SqlCommand(strSql, scConnection)
					cmCommand.CommandTimeout = 60

					' Add parameters
					cmCommand.Parameters.AddRange(aspParams)

					Using daAdapter As New SqlDataAdapter(cmCommand)
						daAdapter.Fill(dsDataSet, "PosPaymentsTransaction")
					End Using

				End Using

			Catch oEx As System.Threading.ThreadAbortException
				tc.Exception(oEx)
				Throw

			Catch oEx As Exception
				tc.Exception(oEx)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.Fill: Error retrieving data from table ""PosPaymentsTransaction"": " & oEx.Message, oEx)

			End Try
		End Using

	End Sub

	''' <summary>
	''' Equality filter plus a validated sort over the caller's connection, with the same
	''' WHERE-then-ORDER BY order as the owned-connection FillSort.
	''' </summary>
	Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter())

		Using tc As New TraceObject ' Set up the trace
			Try

				' Define the sql statement
				Dim strSql As String

				' Define the where clause
				Dim aWhere As New List(Of String)
				For Each spParam As SqlParameter In aspParams
					If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					aWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next

				' Build the sql
				strSql = "SELECT [TransactionGuid], [TransactionSaleID], [TransactionPaymentID], [TransactionAmount], [TransactionAmount2], [TransactonReceipt], [TransactionRef], [TransactionAuthNo], [TransactionTimestamp], [TransactionReversed], [TransactionReversal], [TransactionReversalOf], [TransactionAmountRounded]" & _
					" FROM [PosPaymentsTransaction]"

				If aWhere.Count > 0 Then strSql &= " WHERE " & Join(aWhere.ToArray, " AND ")
				' A sort text that fails the pattern throws here before the command exists, so the
				' supplied connection is never touched.
				If Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)
				strSql &= " ORDER BY " & strOrderBy

				' Load the datatable
				Using cmCommand As New SqlCommand(strSql, scConnection)
					cmCommand.CommandTimeout = 60

					' Add parameters
					cmCommand.Parameters.AddRange(aspParams)

					Using daAdapter As New SqlDataAdapter(cmCommand)
						daAdapter.Fill(dsDataSet, "PosPaymentsTransaction")
					End Using

				End Using

			Catch oEx As System.Threading.ThreadAbortException
				tc.Exception(oEx)
				Throw

			Catch oEx As Exception
				tc.Exception(oEx)
				' As in the other Fill overloads, the wrapped message names Fill rather than
				' FillSort, and the original exception stays available as InnerException.
				Throw New ApplicationException("clsDbPosPaymentsTransaction.Fill: Error retrieving data from table ""PosPaymentsTransaction"": " & oEx.Message, oEx)

			End Try
		End Using

	End Sub

End Class

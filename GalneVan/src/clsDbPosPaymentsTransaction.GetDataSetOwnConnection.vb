' Reads rows of the PosPaymentsTransaction table into a new typed table
' (clsDtPosPaymentsTransaction) or a new typed data set (clsDsPosPaymentsTransaction), always
' selecting the same thirteen columns. Each method first builds its SELECT text, then opens its
' own SqlConnection from the shared g_strConnectionString, fills the result through a
' SqlDataAdapter and closes the connection, so no connection or transaction is shared between
' calls. The filtered overloads turn each caller SqlParameter name into a column test and join the
' tests with AND. The Like overloads use LIKE for string values, and the Sort overloads append the
' caller's ORDER BY text. Each call runs inside a TraceObject that is given any exception;
' ThreadAbortException is rethrown unchanged and every other failure is rethrown wrapped in an
' ApplicationException.
Option Strict On
Option Explicit On
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosPaymentsTransaction

#Region " Properties "

#Region " Helper Classes "

#End Region

#End Region

#Region " Methods "

#Region " Select Methods "

#Region " GetDataTable Methods - will always construct a new connection to the database "

	''' <summary>
	''' Loads rows matching every supplied parameter with an exact '=' test, sorted by strOrderBy.
	''' strOrderBy is added to the SQL as text, not as a parameter, so it must be a valid ORDER BY
	''' list such as "[TransactionTimestamp] DESC".
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String,
												   ByVal ParamArray aspParams() As SqlParameter
												  ) As clsDtPosPaymentsTransaction
		' The TraceObject Using block encloses the whole body, including the Return, so it is
		' disposed on every exit, whether normal or by exception.
		Using mTrace As New modPerformance.TraceObject
			' Declared outside the Try so the Return after End Try can see it; both Catch blocks
			' throw, so that Return is reached only after Fill has completed and dtResults has
			' been assigned.
			Dim dtResults As clsDtPosPaymentsTransaction
			Try
				' Sql string with fields, parameters and sort view identifier constant
				Dim strSql As String = "SELECT [TransactionGuid], " &
												   "[TransactionSaleID], " &
												   "[TransactionPaymentID], " &
												   "[TransactionAmount], " &
												   "[TransactionAmount2], " &
												   "[TransactonReceipt], " &
												   "[TransactionRef], " &
												   "[TransactionAuthNo], " &
												   "[TransactionTimestamp], " &
												   "[TransactionReversed], " &
												   "[TransactionReversal], " &
												   "[TransactionReversalOf], " &
												   "[TransactionAmountRounded]" &
														" FROM [PosPaymentsTransaction]"
				' Add the where clause
				Dim listComponentsOfWhereClause As New List(Of String)
				' Each parameter name, without its '@', doubles as the column name, so names must
				' match columns exactly: "@TransactionSaleID" yields "[TransactionSaleID] =
				' @TransactionSaleID". With no parameters the loop adds nothing and the query is
				' unfiltered.
				For Each sp As SqlParameter In aspParams
					' This check throws inside the Try, so the general Catch below logs it and
					' wraps it again; the caller receives an ApplicationException whose
					' InnerException holds this message.
					If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					' Trim removes '@' from both ends of the name, so "@TransactionRef" becomes
					' the bracketed column [TransactionRef].
					listComponentsOfWhereClause.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
				Next
				' WHERE is added only for a non-empty list, so the keyword never appears with
				' nothing after it. The ORDER BY that follows is always appended: a null or empty
				' strOrderBy becomes ORDER BY (SELECT NULL), which SQL Server accepts but which
				' imposes no order.
				If listComponentsOfWhereClause.Count > 0 Then
					' Two parameters such as @TransactionSaleID and @TransactionReversed give
					' "WHERE [TransactionSaleID] = @TransactionSaleID AND [TransactionReversed] =
					' @TransactionReversed", so a row must pass every test to be returned.
					strSql &= " WHERE " & Join(listComponentsOfWhereClause.ToArray, " AND ")
				End If

				' append order by
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Execute query
				Using conn As New SqlConnection(g_strConnectionString)
					' The connection is opened before Fill. SqlDataAdapter.Fill leaves open a
					' connection it did not open itself, so the explicit Close and End Using below
					' are what release it.
					conn.Open()
					Using comm As New SqlCommand(strSql, conn)
						' Gives the query 60 seconds instead of the 30-second SqlCommand default;
						' a timeout surfaces as a SqlException, which the general Catch wraps.
						comm.CommandTimeout = 60
						' Attaches the caller's own SqlParameter objects, whose names must match
						' the placeholders built above. ADO.NET lets a parameter belong to only
						' one command's collection, so each call needs parameter objects that have
						' not already been added to another command.
						comm.Parameters.AddRange(aspParams)
						Using da As New SqlDataAdapter(comm)
							' A fresh table is created for each call. The adapter matches result
							' columns to the typed table's columns by name.
							dtResults = New clsDtPosPaymentsTransaction
							da.Fill(dtResults)
						End Using
					End Using
					' Closes the connection before the TraceObject is disposed; End Using would
					' close it as well.
					conn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				' ThreadAbortException has its own Catch so it is logged and rethrown unchanged
				' rather than wrapped; the runtime re-raises it at the end of any Catch in any
				' case.
				mTrace.Exception(ex)
				Throw
			Catch ex As Exception
				' Any other failure is logged here and rethrown as an ApplicationException that
				' keeps the original as InnerException. This covers the '@' check, a connection
				' error, a timeout or invalid ORDER BY text.
				mTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataTable: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
			End Try
			' Reached only on success. When no row matches, the result is an empty table, not
			' Nothing.
			Return dtResults
		End Using
	End Function


	Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter
												  ) As clsDtPosPaymentsTransaction
		Using mTrace As New modPerformance.TraceObject
			Dim dtResults As clsDtPosPaymentsTransaction
			Try
				' Sql string with fields, parameters and sort view identifier constant
				Dim strSql As String = "SELECT [TransactionGuid], " &
												   "[TransactionSaleID], " &
												   "[TransactionPaymentID], " &
												   "[TransactionAmount], " &
												   "[TransactionAmount2], " &
												   "[TransactonReceipt], " &
												   "[TransactionRef], " &
												   "[TransactionAuthNo], " &
												   "[TransactionTimestamp], " &
												   "[TransactionReversed], " &
												   "[TransactionReversal], " &
												   "[TransactionReversalOf], " &
												   "[TransactionAmountRounded]" &
														" FROM [PosPaymentsTransaction]"
				' Add the where clause
				Dim listComponentsOfWhereClause As New List(Of String)
				For Each sp As SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					' The choice depends on the .NET type of Value, not on SqlDbType. A parameter
					' typed NVarChar whose Value is DBNull.Value falls to '=', and under SQL
					' Server's default ANSI_NULLS setting that test matches no rows.
					If TypeOf sp.Value Is String Then
						listComponentsOfWhereClause.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
					Else
						listComponentsOfWhereClause.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
					End If
				Next
				' As in the equality overloads, an empty parameter list leaves the query
				' unfiltered, returning every row.
				If listComponentsOfWhereClause.Count > 0 Then
					strSql &= " WHERE " & Join(listComponentsOfWhereClause.ToArray, " AND ")
				End If

				' Execute query
				Using conn As New SqlConnection(g_strConnectionString)
					conn.Open()
					Using comm As New SqlCommand(strSql, conn)
						comm.CommandTimeout = 60
						' A call with no arguments passes an empty ParamArray, so AddRange adds
						' nothing and the unfiltered query runs without parameters.
						comm.Parameters.AddRange(aspParams)
						Using da As New SqlDataAdapter(comm)
							dtResults = New clsDtPosPaymentsTransaction
							da.Fill(dtResults)
						End Using
					End Using
					conn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				mTrace.Exception(ex)
				Throw
			Catch ex As Exception
				mTrace.Exception(ex)
				' Uses the same wrapping as the other overloads; the message prefix is shared by
				' all table-returning overloads, so the inner exception's stack trace shows which
				' query failed.
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataTable: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
			End Try
			Return dtResults
		End Using
	End Function


	''' <summary>
	''' Combines the LIKE filtering of GetDataTableLike with the ORDER BY handling of
	''' GetDataTableSort. strOrderBy is concatenated as text after the WHERE, so it must be a valid
	''' ORDER BY list over these columns.
	''' </summary>
	Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String,
												   ByVal ParamArray aspParams() As SqlParameter
												  ) As clsDtPosPaymentsTransaction
		Using mTrace As New modPerformance.TraceObject
			Dim dtResults As clsDtPosPaymentsTransaction
			Try
				' Sql string with fields, parameters and sort view identifier constant
				Dim strSql As String = "SELECT [TransactionGuid], " &
												   "[TransactionSaleID], " &
												   "[TransactionPaymentID], " &
												   "[TransactionAmount], " &
												   "[TransactionAmount2], " &
												   "[TransactonReceipt], " &
												   "[TransactionRef], " &
												   "[TransactionAuthNo], " &
												   "[TransactionTimestamp], " &
												   "[TransactionReversed], " &
												   "[TransactionReversal], " &
												   "[TransactionReversalOf], " &
												   "[TransactionAmountRounded]" &
														" FROM [PosPaymentsTransaction]"
				' Add the where clause
				Dim listComponentsOfWhereClause As New List(Of String)
				For Each sp As SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					' For example, @TransactionAuthNo = "A%" and @TransactionReversed = True
					' become "[TransactionAuthNo] LIKE @TransactionAuthNo" and
					' "[TransactionReversed] = @TransactionReversed", which are then joined with
					' AND.
					If TypeOf sp.Value Is String Then
						listComponentsOfWhereClause.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
					Else
						listComponentsOfWhereClause.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
					End If
				Next
				If listComponentsOfWhereClause.Count > 0 Then
					strSql &= " WHERE " & Join(listComponentsOfWhereClause.ToArray, " AND ")
				End If

				' append order by
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Execute query
				Using conn As New SqlConnection(g_strConnectionString)
					conn.Open()
					Using comm As New SqlCommand(strSql, conn)
						' The timeout and the error handling match the other overloads, so a slow
						' LIKE scan over a large table fails after 60 seconds.
						comm.CommandTimeout = 60
						comm.Parameters.AddRange(aspParams)
						Using da As New SqlDataAdapter(comm)
							dtResults = New clsDtPosPaymentsTransaction
							da.Fill(dtResults)
						End Using
					End Using
					conn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				mTrace.Exception(ex)
				Throw
			Catch ex As Exception
				mTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataTable: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
			End Try
			Return dtResults
		End Using
	End Function


	''' <summary>
	''' Loads the rows whose TransactionGuid equals guidTransactionGuid, using a fixed WHERE and no
	''' ORDER BY. A Guid that matches nothing yields an empty table.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal guidTransactionGuid As Guid
												  ) As clsDtPosPaymentsTransaction
		Using mTrace As New modPerformance.TraceObject
			Dim dtResults As clsDtPosPaymentsTransaction
			Try
				' Sql string with fields, parameters and sort view identifier constant
				Dim strSql As String = "SELECT [TransactionGuid], " &
												   "[TransactionSaleID], " &
												   "[TransactionPaymentID], " &
												   "[TransactionAmount], " &
												   "[TransactionAmount2], " &
												   "[TransactonReceipt], " &
												   "[TransactionRef], " &
												   "[TransactionAuthNo], " &
												   "[TransactionTimestamp], " &
												   "[TransactionReversed], " &
												   "[TransactionReversal], " &
												   "[TransactionReversalOf], " &
												   "[TransactionAmountRounded]" &
														" FROM [PosPaymentsTransaction] WHERE [TransactionGuid] = @TransactionGuid"
				' Execute query
				Using conn As New SqlConnection(g_strConnectionString)
					conn.Open()
					Using comm As New SqlCommand(strSql, conn)
						comm.CommandTimeout = 60
						' AddWithValue infers SqlDbType.UniqueIdentifier from the Guid. The name
						' must stay in step with the literal "@TransactionGuid" in the query text
						' above.
						comm.Parameters.AddWithValue("@TransactionGuid", guidTransactionGuid)
						Using da As New SqlDataAdapter(comm)
							dtResults = New clsDtPosPaymentsTransaction
							da.Fill(dtResults)
						End Using
					End Using
					conn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				mTrace.Exception(ex)
				Throw
			Catch ex As Exception
				mTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataTable: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
			End Try
			Return dtResults
		End Using
	End Function


	''' <summary>
	''' The same Guid lookup with an ORDER BY appended. A call that passes a String and a Guid binds
	''' here, not to the ParamArray overload, because a Guid cannot convert to SqlParameter. A null
	''' or empty strOrderBy gives ORDER BY (SELECT NULL).
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String,
												   ByVal guidTransactionGuid As Guid
												   ) As clsDtPosPaymentsTransaction
		Using mTrace As New modPerformance.TraceObject
			Dim dtResults As clsDtPosPaymentsTransaction
			Try
				' Sql string with fields, parameters and sort view identifier constant
				Dim strSql As String = "SELECT [TransactionGuid], " &
												   "[TransactionSaleID], " &
												   "[TransactionPaymentID], " &
												   "[TransactionAmount], " &
												   "[TransactionAmount2], " &
												   "[TransactonReceipt], " &
												   "[TransactionRef], " &
												   "[TransactionAuthNo], " &
												   "[TransactionTimestamp], " &
												   "[TransactionReversed], " &
												   "[TransactionReversal], " &
												   "[TransactionReversalOf], " &
												   "[TransactionAmountRounded]" &
														" FROM [PosPaymentsTransaction]" &
														" WHERE [TransactionGuid] = @TransactionGuid" &
														" ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Execute query
				Using conn As New SqlConnection(g_strConnectionString)
					conn.Open()
					Using comm As New SqlCommand(strSql, conn)
						comm.CommandTimeout = 60
						' The parameter is added after the SQL text is fixed; the SQL holds only
						' the placeholder, and the value travels separately.
						comm.Parameters.AddWithValue("@TransactionGuid", guidTransactionGuid)
						Using da As New SqlDataAdapter(comm)
							dtResults = New clsDtPosPaymentsTransaction
							da.Fill(dtResults)
						End Using
					End Using
					conn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				mTrace.Exception(ex)
				Throw
			Catch ex As Exception
				mTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataTable: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
			End Try
			Return dtResults
		End Using
	End Function

#End Region

#Region " GetDataSet Methods - will always construct a new connection to the database "

	''' <summary>
	''' Loads the whole table into a new data set, with no WHERE and no ORDER BY. A call to
	''' GetDataSet() with no arguments binds to this overload, because VB prefers a match that needs
	''' no ParamArray expansion; the ParamArray overload would return the same rows.
	''' </summary>
	Friend Shared Function GetDataSet(
										  ) As clsDsPosPaymentsTransaction
		Using mTrace As New modPerformance.TraceObject
			Dim dsResults As clsDsPosPaymentsTransaction
			Try
				' Sql string with fields, parameters and sort view identifier constant
				Dim strSql As String = "SELECT [TransactionGuid], " &
												   "[TransactionSaleID], " &
												   "[TransactionPaymentID], " &
												   "[TransactionAmount], " &
												   "[TransactionAmount2], " &
												   "[TransactonReceipt], " &
												   "[TransactionRef], " &
												   "[TransactionAuthNo], " &
												   "[TransactionTimestamp], " &
												   "[TransactionReversed], " &
												   "[TransactionReversal], " &
												   "[TransactionReversalOf], " &
												   "[TransactionAmountRounded]" &
														" FROM [PosPaymentsTransaction]"
				' Execute query
				Using conn As New SqlConnection(g_strConnectionString)
					conn.Open()
					Using comm As New SqlCommand(strSql, conn)
						comm.CommandTimeout = 60
						Using da As New SqlDataAdapter(comm)
							dsResults = New clsDsPosPaymentsTransaction
							' Rows go into the data set table named "PosPaymentsTransaction". If
							' the typed data set defines that table, its columns receive the data;
							' otherwise the adapter adds a new table under that name, so the name
							' has to match the typed definition.
							da.Fill(dsResults, "PosPaymentsTransaction")
						End Using
					End Using
					conn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				mTrace.Exception(ex)
				Throw
			Catch ex As Exception
				mTrace.Exception(ex)
				' Uses the same wrapping as the table methods, with a GetDataSet prefix in the
				' message.
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataSet: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
			End Try
			Return dsResults
		End Using
	End Function


	''' <summary>
	''' Loads every row, sorted by strOrderBy, into the data set. An invalid strOrderBy
	''' makes the query fail.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String
											 ) As clsDsPosPaymentsTransaction
		' A call with only strOrderBy binds to this overload rather than to the ParamArray
		' overload below, which would build the same query with no WHERE.
		Using mTrace As New modPerformance.TraceObject
			Dim dsResults As clsDsPosPaymentsTransaction
			Try
				' Sql string with fields, parameters and sort view identifier constant
				Dim strSql As String = "SELECT [TransactionGuid], " &
												   "[TransactionSaleID], " &
												   "[TransactionPaymentID], " &
												   "[TransactionAmount], " &
												   "[TransactionAmount2], " &
												   "[TransactonReceipt], " &
												   "[TransactionRef], " &
												   "[TransactionAuthNo], " &
												   "[TransactionTimestamp], " &
												   "[TransactionReversed], " &
												   "[TransactionReversal], " &
												   "[TransactionReversalOf], " &
												   "[TransactionAmountRounded]" &
														" FROM [PosPaymentsTransaction] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Execute query
				Using conn As New SqlConnection(g_strConnectionString)
					conn.Open()
					Using comm As New SqlCommand(strSql, conn)
						comm.CommandTimeout = 60
						Using da As New SqlDataAdapter(comm)
							dsResults = New clsDsPosPaymentsTransaction
							' Fills the same named table as the unsorted GetDataSet, so the rows
							' arrive in the requested order.
							da.Fill(dsResults, "PosPaymentsTransaction")
						End Using
					End Using
					conn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				mTrace.Exception(ex)
				Throw
			Catch ex As Exception
				mTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataSet: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
			End Try
			Return dsResults
		End Using
	End Function


	Friend Shared Function GetDataSet(
								  ByVal ParamArray aspParams() As SqlParameter
								) As clsDsPosPaymentsTransaction
		Using mTrace As New modPerformance.TraceObject
			Dim dsResults As clsDsPosPaymentsTransaction
			Try
				' Sql string with fields, parameters and sort view identifier constant
				Dim strSql As String = "SELECT [TransactionGuid], " &
												   "[TransactionSaleID], " &
												   "[TransactionPaymentID], " &
												   "[TransactionAmount], " &
												   "[TransactionAmount2], " &
												   "[TransactonReceipt], " &
												   "[TransactionRef], " &
												   "[TransactionAuthNo], " &
												   "[TransactionTimestamp], " &
												   "[TransactionReversed], " &
												   "[TransactionReversal], " &
												   "[TransactionReversalOf], " &
												   "[TransactionAmountRounded]" &
														" FROM [PosPaymentsTransaction]"
				' Add the where clause
				Dim listComponentsOfWhereClause As New List(Of String)
				For Each sp As SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					' String values are compared with '=' here as well; pattern matching needs the
					' Like overloads.
					listComponentsOfWhereClause.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
				Next
				If listComponentsOfWhereClause.Count > 0 Then
					strSql &= " WHERE " & Join(listComponentsOfWhereClause.ToArray, " AND ")
				End If

				' Execute query
				Using conn As New SqlConnection(g_strConnectionString)
					conn.Open()
					Using comm As New SqlCommand(strSql, conn)
						comm.CommandTimeout = 60
						' The parameters are added only after the WHERE text has been built from
						' their names, so placeholders and parameters always correspond one to
						' one.
						comm.Parameters.AddRange(aspParams)
						Using da As New SqlDataAdapter(comm)
							dsResults = New clsDsPosPaymentsTransaction
							da.Fill(dsResults, "PosPaymentsTransaction")
						End Using
					End Using
					conn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				mTrace.Exception(ex)
				Throw
			Catch ex As Exception
				mTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataSet: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
			End Try
			Return dsResults
		End Using
	End Function


	''' <summary>
	''' Builds the WHERE from the parameters and then appends the ORDER BY. A call that passes only
	''' strOrderBy binds to the single-argument GetDataSetSort, which produces the same query.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String,
								  ByVal ParamArray aspParams() As SqlParameter
								) As clsDsPosPaymentsTransaction
		Using mTrace As New modPerformance.TraceObject
			Dim dsResults As clsDsPosPaymentsTransaction
			Try
				' Sql string with fields, parameters and sort view identifier constant
				Dim strSql As String = "SELECT [TransactionGuid], " &
												   "[TransactionSaleID], " &
												   "[TransactionPaymentID], " &
												   "[TransactionAmount], " &
												   "[TransactionAmount2], " &
												   "[TransactonReceipt], " &
												   "[TransactionRef], " &
												   "[TransactionAuthNo], " &
												   "[TransactionTimestamp], " &
												   "[TransactionReversed], " &
												   "[TransactionReversal], " &
												   "[TransactionReversalOf], " &
												   "[TransactionAmountRounded]" &
														" FROM [PosPaymentsTransaction]"

				' Add the where clause
				Dim listComponentsOfWhereClause As New List(Of String)
				For Each sp As SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					listComponentsOfWhereClause.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
				Next
				If listComponentsOfWhereClause.Count > 0 Then
					strSql &= " WHERE " & Join(listComponentsOfWhereClause.ToArray, " AND ")
				End If

				' append order by
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Execute query
				Using conn As New SqlConnection(g_strConnectionString)
					conn.Open()
					Using comm As New SqlCommand(strSql, conn)
						comm.CommandTimeout = 60
						comm.Parameters.AddRange(aspParams)
						Using da As New SqlDataAdapter(comm)
							dsResults = New clsDsPosPaymentsTransaction
							' A fresh data set is created on each call, so rows never accumulate
							' from an earlier call.
							da.Fill(dsResults, "PosPaymentsTransaction")
						End Using
					End Using
					conn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				mTrace.Exception(ex)
				Throw
			Catch ex As Exception
				mTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataSet: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
			End Try
			Return dsResults
		End Using
	End Function


	''' <summary>
	''' Makes the same LIKE or '=' choice as GetDataTableLike, fills the data set table, and adds no
	''' ORDER BY.
	''' </summary>
	Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter
								) As clsDsPosPaymentsTransaction
		Using mTrace As New modPerformance.TraceObject
			Dim dsResults As clsDsPosPaymentsTransaction
			Try
				' Sql string with fields, parameters and sort view identifier constant
				Dim strSql As String = "SELECT [TransactionGuid], " &
												   "[TransactionSaleID], " &
												   "[TransactionPaymentID], " &
												   "[TransactionAmount], " &
												   "[TransactionAmount2], " &
												   "[TransactonReceipt], " &
												   "[TransactionRef], " &
												   "[TransactionAuthNo], " &
												   "[TransactionTimestamp], " &
												   "[TransactionReversed], " &
												   "[TransactionReversal], " &
												   "[TransactionReversalOf], " &
												   "[TransactionAmountRounded]" &
														" FROM [PosPaymentsTransaction]"

				' Add the where clause
				Dim listComponentsOfWhereClause As New List(Of String)
				For Each sp As SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					' Only a String value switches the test to LIKE; a Guid, Boolean or number
					' keeps '='.
					If TypeOf sp.Value Is String Then
						listComponentsOfWhereClause.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
					Else
						listComponentsOfWhereClause.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
					End If
				Next
				If listComponentsOfWhereClause.Count > 0 Then
					strSql &= " WHERE " & Join(listComponentsOfWhereClause.ToArray, " AND ")
				End If

				' Execute query
				Using conn As New SqlConnection(g_strConnectionString)
					conn.Open()
					Using comm As New SqlCommand(strSql, conn)
						comm.CommandTimeout = 60
						comm.Parameters.AddRange(aspParams)
						Using da As New SqlDataAdapter(comm)
							dsResults = New clsDsPosPaymentsTransaction
							da.Fill(dsResults, "PosPaymentsTransaction")
						End Using
					End Using
					conn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				mTrace.Exception(ex)
				Throw
			Catch ex As Exception
				mTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataSet: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
			End Try
			Return dsResults
		End Using
	End Function


	''' <summary>
	''' Combines LIKE filtering with the caller's ORDER BY text, as GetDataTableLikeSort does, but
	''' fills a data set. The ORDER BY is appended after the WHERE, so it is valid only if it names
	''' columns of this table.
	''' </summary>
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String,
								  ByVal ParamArray aspParams() As SqlParameter
								) As clsDsPosPaymentsTransaction
		Using mTrace As New modPerformance.TraceObject
			Dim dsResults As clsDsPosPaymentsTransaction
			Try
				' Sql string with fields, parameters and sort view identifier constant
				Dim strSql As String = "SELECT [TransactionGuid], " &
												   "[TransactionSaleID], " &
												   "[TransactionPaymentID], " &
												   "[TransactionAmount], " &
												   "[TransactionAmount2], " &
												   "[TransactonReceipt], " &
												   "[TransactionRef], " &
												   "[TransactionAuthNo], " &
												   "[TransactionTimestamp], " &
												   "[TransactionReversed], " &
												   "[TransactionReversal], " &
												   "[TransactionReversalOf], " &
												   "[TransactionAmountRounded]" &
														" FROM [PosPaymentsTransaction]"

				' Add the where clause
				Dim listComponentsOfWhereClause As New List(Of String)
				For Each sp As SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					If TypeOf sp.Value Is String Then
						listComponentsOfWhereClause.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
					Else
						listComponentsOfWhereClause.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
					End If
				Next
				If listComponentsOfWhereClause.Count > 0 Then
					strSql &= " WHERE " & Join(listComponentsOfWhereClause.ToArray, " AND ")
				End If
				' append order by
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Execute query
				Using conn As New SqlConnection(g_strConnectionString)
					conn.Open()
					Using comm As New SqlCommand(strSql, conn)
						comm.CommandTimeout = 60
						' The caller's parameter objects are attached to this command after the
						' SQL text has been built from their names.
						comm.Parameters.AddRange(aspParams)
						Using da As New SqlDataAdapter(comm)
							dsResults = New clsDsPosPaymentsTransaction
							da.Fill(dsResults, "PosPaymentsTransaction")
						End Using
					End Using
					conn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				mTrace.Exception(ex)
				Throw
			Catch ex As Exception
				mTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataSet: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
			End Try
			Return dsResults
		End Using
	End Function


	''' <summary>
	''' Loads the rows whose TransactionGuid equals guidTransactionGuid into the data set's
	''' "PosPaymentsTransaction" table. The WHERE is fixed and there is no ORDER BY, so a Guid that
	''' matches nothing leaves that table empty.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal guidTransactionGuid As Guid
												  ) As clsDsPosPaymentsTransaction
		Using mTrace As New modPerformance.TraceObject
			Dim dsResults As clsDsPosPaymentsTransaction
			Try
				' Sql string with fields, parameters and sort view identifier constant
				Dim strSql As String = "SELECT [TransactionGuid], " &
												   "[TransactionSaleID], " &
												   "[TransactionPaymentID], " &
												   "[TransactionAmount], " &
												   "[TransactionAmount2], " &
												   "[TransactonReceipt], " &
												   "[TransactionRef], " &
												   "[TransactionAuthNo], " &
												   "[TransactionTimestamp], " &
												   "[TransactionReversed], " &
												   "[TransactionReversal], " &
												   "[TransactionReversalOf], " &
												   "[TransactionAmountRounded]" &
														" FROM [PosPaymentsTransaction] WHERE [TransactionGuid] = @TransactionGuid"
				' Execute query
				Using conn As New SqlConnection(g_strConnectionString)
					conn.Open()
					Using comm As New SqlCommand(strSql, conn)
						comm.CommandTimeout = 60
						' AddWithValue infers UniqueIdentifier from the Guid, matching the fixed
						' @TransactionGuid placeholder.
						comm.Parameters.AddWithValue("@TransactionGuid", guidTransactionGuid)
						Using da As New SqlDataAdapter(comm)
							dsResults = New clsDsPosPaymentsTransaction
							da.Fill(dsResults, "PosPaymentsTransaction")
						End Using
					End Using
					conn.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				mTrace.Exception(ex)
				Throw
			Catch ex As Exception
				mTrace.Exception(ex)
				Throw New ApplicationException("clsDbPosPaymentsTransaction.GetDataSet: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
			End Try
			' Reached only when Fill succeeded, so the returned data set is never Nothing.
			Return dsResults
		End Using
	End Function

#End Region

#End Region

#End Region

End Class

' Reads rows of the POSKitItemExclude table through caller-supplied connections and transactions,
' returning a single typed row, a typed table or a typed dataset. Every method builds SELECT text
' over the same six columns and runs it through a SqlDataAdapter with a 5-second command timeout.
' The ParamArray overloads turn each SqlParameter name into a column filter joined with AND, and
' the Like overloads use LIKE for string values. The Sort overloads pass strOrderBy through
' EnsureSafeOrderByClause before appending it. Failures are recorded on a TraceObject and rethrown
' wrapped in an ApplicationException, except a ThreadAbortException, which is rethrown as itself.
Option Strict On

Imports System
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPOSKitItemExclude

#Region " Public GetDataRow Methods "

	''' <summary>
	''' Returns the first row whose columns equal the given parameter values, or Nothing when no row
	''' matches. Each parameter name, minus its '@', must be a column of the table.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, _
   ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
   As clsDrPOSKitItemExclude
		' The trace object spans the whole call and is disposed at End Using, whether the method
		' returns or throws.
		Using clsTrace As modPerformance.TraceObject = New modPerformance.TraceObject
			' Stays Nothing unless the fill produces at least one row, which is how callers tell
			' "not found" apart from a failure.
			Dim drRow As clsDrPOSKitItemExclude = Nothing
			Try
				Dim aslCriteria As List(Of String) = New List(Of String)
				Const strCmdTextSelectFrom As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
				Dim strCmdText As String = strCmdTextSelectFrom

				Dim aspParam As SqlParameter
				' Builds one equality test per parameter, in the order the parameters were passed.
				For Each aspParam In aspParams
					' This check runs inside the Try, so its ApplicationException is caught below
					' and wrapped again. The caller sees "clsDbPOSKitItemExclude.GetDataRow: Error
					' retrieving data from table "POSKitItemExclude": Parameter name missing
					' leading '@'. Parameter: ProductCode".
					If (aspParam.ParameterName.StartsWith("@") = False) Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					' The column name comes from the parameter name with '@' trimmed from both
					' ends. For example, "@ProductCode" becomes "[ProductCode] = @ProductCode".
					aslCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
				Next aspParam

				' With no parameters there is no WHERE clause and the whole table is read. With
				' two parameters the clause reads "WHERE [POSKitItemID] = @POSKitItemID AND
				' [ProductCode] = @ProductCode".
				If (aslCriteria.Count > 0) Then strCmdText += " WHERE " & Join(aslCriteria.ToArray(), " AND ")
				' When the connection has a pending local transaction, SqlCommand requires that
				' same transaction here or the command fails. stTransaction may be Nothing only
				' when no transaction is open on scConnection.
				Using sccCommand As SqlCommand = New SqlCommand(strCmdText, scConnection, stTransaction)
					' The timeout is in seconds. A query running longer raises a SqlException,
					' which is wrapped like any other failure.
					sccCommand.CommandTimeout = 5
					' A SqlParameterCollection rejects a parameter already held by another
					' collection, so each call needs its own SqlParameter objects.
					sccCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(sccCommand)
						Using dtPOSKitItemExclude As clsDtPOSKitItemExclude = New clsDtPOSKitItemExclude
							' Fill opens the connection only if it is closed and closes it again
							' afterwards. An open connection, as a transaction needs, is left
							' open.
							sdaDataAdapter.Fill(dtPOSKitItemExclude)
							If (dtPOSKitItemExclude.Rows.Count > 0) Then
								' Only the first row is kept. Without an ORDER BY, SQL Server
								' gives no fixed order, so which of several matches comes back is
								' not defined. The cast relies on clsDtPOSKitItemExclude creating
								' clsDrPOSKitItemExclude rows, and an InvalidCastException would
								' be wrapped below.
								drRow = CType(dtPOSKitItemExclude.Rows(0), clsDrPOSKitItemExclude)
							End If
						End Using
					End Using
				End Using
			Catch objException As Threading.ThreadAbortException
				' Catching this separately keeps a thread abort out of the general handler, so it
				' is traced and rethrown unchanged instead of being wrapped.
				clsTrace.Exception(objException)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				' Keeps the original exception as InnerException and appends its message to a
				' prefix that names the method and the table.
				Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataRow: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
			End Try
			' Reached only when no exception escaped the Try, so Nothing here always means zero
			' matching rows.
			Return drRow
		End Using
	End Function

	''' <summary>
	''' Like GetDataRow, except that string-valued parameters are compared with LIKE, so the caller
	''' controls matching through the wildcards it places in the value.
	''' </summary>
	Friend Shared Function GetDataRowLike(ByVal scConnection As SqlClient.SqlConnection, _
	 ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
	 As clsDrPOSKitItemExclude
		Using clsTrace As modPerformance.TraceObject = New modPerformance.TraceObject
			Dim drRow As clsDrPOSKitItemExclude = Nothing
			Try
				Dim aslCriteria As List(Of String) = New List(Of String)
				Const strCmdTextSelectFrom As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
				Dim strCmdText As String = strCmdTextSelectFrom

				Dim aspParam As SqlParameter
				For Each aspParam In aspParams
					If (aspParam.ParameterName.StartsWith("@") = False) Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)

					' The test is on the runtime type of Value. A value of "ABC%" for @ProductCode
					' gives "[ProductCode] LIKE @ProductCode" and matches every code starting with
					' ABC. Without wildcards the value must match the whole column, apart from '_'
					' and bracket patterns, which LIKE still interprets.
					If TypeOf aspParam.Value Is String Then
						aslCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
					Else
						' Guid, Boolean, date and other non-string values keep an exact
						' comparison. A DBNull value also lands here, and "= NULL" matches no rows
						' under SQL Server's default ANSI_NULLS setting.
						aslCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
					End If
				Next aspParam

				If (aslCriteria.Count > 0) Then strCmdText += " WHERE " & Join(aslCriteria.ToArray(), " AND ")
				Using sccCommand As SqlCommand = New SqlCommand(strCmdText, scConnection, stTransaction)
					sccCommand.CommandTimeout = 5
					sccCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(sccCommand)
						Using dtPOSKitItemExclude As clsDtPOSKitItemExclude = New clsDtPOSKitItemExclude
							sdaDataAdapter.Fill(dtPOSKitItemExclude)
							If (dtPOSKitItemExclude.Rows.Count > 0) Then
								drRow = CType(dtPOSKitItemExclude.Rows(0), clsDrPOSKitItemExclude)
							End If
						End Using
					End Using
				End Using
			Catch objException As Threading.ThreadAbortException
				clsTrace.Exception(objException)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataRow: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
			End Try
			Return drRow
		End Using
	End Function

	''' <summary>
	''' Looks a row up by its POSKitItemExcludeID and returns Nothing when no row has that ID.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, _
	 ByVal guidPOSKitItemExcludeID As Guid) As clsDrPOSKitItemExclude
		Using clsTrace As modPerformance.TraceObject = New modPerformance.TraceObject
			Dim drRow As clsDrPOSKitItemExclude = Nothing
			Try
				Const strCmdText As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude] WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID"
				Using sccCommand As SqlCommand = New SqlCommand(strCmdText, scConnection, stTransaction)
					sccCommand.CommandTimeout = 5
					' AddWithValue infers the parameter type from the Guid, so the value is sent
					' as a uniqueidentifier with no string conversion.
					sccCommand.Parameters.AddWithValue("@POSKitItemExcludeID", guidPOSKitItemExcludeID)
					Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(sccCommand)
						Using dtPOSKitItemExclude As clsDtPOSKitItemExclude = New clsDtPOSKitItemExclude
							sdaDataAdapter.Fill(dtPOSKitItemExclude)
							If (dtPOSKitItemExclude.Rows.Count > 0) Then
								' The first filled row is returned. Any further rows with the same
								' ID are ignored.
								drRow = CType(dtPOSKitItemExclude.Rows(0), clsDrPOSKitItemExclude)
							End If
						End Using
					End Using
				End Using
			Catch objException As Threading.ThreadAbortException
				clsTrace.Exception(objException)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataRow: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
			End Try
			Return drRow
		End Using
	End Function

#End Region

#Region " Public GetDataTable Methods "

	''' <summary>
	''' Returns every row of the table unfiltered and unsorted. The new table is not disposed here,
	''' so the caller owns it.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) _
	 As clsDtPOSKitItemExclude
		Using clsTrace As modPerformance.TraceObject = New modPerformance.TraceObject
			Dim dtPOSKitItemExclude As clsDtPOSKitItemExclude
			Try
				Const strCmdText As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
				Using sccCommand As SqlCommand = New SqlCommand(strCmdText, scConnection, stTransaction)
					sccCommand.CommandTimeout = 5
					Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(sccCommand)
						' The table is created inside the adapter block, so a failure before this
						' point leaves the variable unassigned. That is harmless, because every
						' Catch rethrows and Return is never reached.
						dtPOSKitItemExclude = New clsDtPOSKitItemExclude
						sdaDataAdapter.Fill(dtPOSKitItemExclude)
					End Using
				End Using
			Catch objException As Threading.ThreadAbortException
				clsTrace.Exception(objException)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataTable: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
			End Try
			' An empty table, not Nothing, is returned when the table holds no rows.
			Return dtPOSKitItemExclude
		End Using
	End Function

	''' <summary>
	''' Reads the whole table sorted by strOrderBy, which is appended to the SQL text as given once
	''' it passes the sort check.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) _
	 As clsDtPOSKitItemExclude
		Using clsTrace As modPerformance.TraceObject = New modPerformance.TraceObject
			Dim dtPOSKitItemExclude As clsDtPOSKitItemExclude
			Try
				' The check runs inside the Try before any SQL text exists, so a rejected clause
				' reaches the caller wrapped in the GetDataTable error message and no command is
				' sent.
				EnsureSafeOrderByClause(strOrderBy)
				Dim strCmdText As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude] ORDER BY " & strOrderBy
				Using sccCommand As SqlCommand = New SqlCommand(strCmdText, scConnection, stTransaction)
					sccCommand.CommandTimeout = 5
					Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(sccCommand)
						dtPOSKitItemExclude = New clsDtPOSKitItemExclude
						sdaDataAdapter.Fill(dtPOSKitItemExclude)
					End Using
				End Using
			Catch objException As Threading.ThreadAbortException
				clsTrace.Exception(objException)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataTable: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
			End Try
			Return dtPOSKitItemExclude
		End Using
	End Function

	''' <summary>
	''' Returns all rows whose columns equal the parameter values, built the same way as in
	''' GetDataRow. No match gives an empty table.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, _
	  ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
	  As clsDtPOSKitItemExclude
		Using clsTrace As modPerformance.TraceObject = New modPerformance.TraceObject
			Dim dtPOSKitItemExclude As clsDtPOSKitItemExclude
			Try
				Dim aslCriteria As List(Of String) = New List(Of String)
				Const strCmdTextSelectFrom As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
				Dim strCmdText As String = strCmdTextSelectFrom

				Dim aspParam As SqlParameter
				For Each aspParam In aspParams
					If (aspParam.ParameterName.StartsWith("@") = False) Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					aslCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
				Next aspParam

				' Calling this with no parameters gives the same result as the two-argument
				' GetDataTable.
				If (aslCriteria.Count > 0) Then strCmdText += " WHERE " & Join(aslCriteria.ToArray(), " AND ")
				Using sccCommand As SqlCommand = New SqlCommand(strCmdText, scConnection, stTransaction)
					sccCommand.CommandTimeout = 5
					sccCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(sccCommand)
						dtPOSKitItemExclude = New clsDtPOSKitItemExclude
						sdaDataAdapter.Fill(dtPOSKitItemExclude)
					End Using
				End Using
			Catch objException As Threading.ThreadAbortException
				clsTrace.Exception(objException)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataTable: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
			End Try
			Return dtPOSKitItemExclude
		End Using
	End Function

	''' <summary>
	''' Filters as GetDataTable does, then sorts. The ORDER BY must follow the WHERE clause, which
	''' is why it is appended last.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, _
	 ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
	 As clsDtPOSKitItemExclude
		Using clsTrace As modPerformance.TraceObject = New modPerformance.TraceObject
			Dim dtPOSKitItemExclude As clsDtPOSKitItemExclude
			Try
				Dim aslCriteria As List(Of String) = New List(Of String)
				Const strCmdTextSelectFrom As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
				Dim strCmdText As String = strCmdTextSelectFrom

				Dim aspParam As SqlParameter
				For Each aspParam In aspParams
					If (aspParam.ParameterName.StartsWith("@") = False) Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					aslCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
				Next aspParam

				If (aslCriteria.Count > 0) Then strCmdText += " WHERE " & Join(aslCriteria.ToArray(), " AND ")
				' The sort check comes after the criteria loop, so a missing '@' is reported
				' before a bad sort clause.
				EnsureSafeOrderByClause(strOrderBy)
				' With @ProductCode and strOrderBy "[POSKitItemID] DESC", the text ends "WHERE
				' [ProductCode] = @ProductCode ORDER BY [POSKitItemID] DESC".
				strCmdText += " ORDER BY " & strOrderBy
				Using sccCommand As SqlCommand = New SqlCommand(strCmdText, scConnection, stTransaction)
					sccCommand.CommandTimeout = 5
					sccCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(sccCommand)
						dtPOSKitItemExclude = New clsDtPOSKitItemExclude
						sdaDataAdapter.Fill(dtPOSKitItemExclude)
					End Using
				End Using
			Catch objException As Threading.ThreadAbortException
				clsTrace.Exception(objException)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataTable: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
			End Try
			Return dtPOSKitItemExclude
		End Using
	End Function


	''' <summary>
	''' Returns every row matching the parameters, using LIKE for string values and "=" for all
	''' others, as GetDataRowLike does.
	''' </summary>
	Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, _
	 ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
	 As clsDtPOSKitItemExclude
		Using clsTrace As modPerformance.TraceObject = New modPerformance.TraceObject
			Dim dtPOSKitItemExclude As clsDtPOSKitItemExclude
			Try
				Dim aslCriteria As List(Of String) = New List(Of String)
				Const strCmdTextSelectFrom As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
				Dim strCmdText As String = strCmdTextSelectFrom

				Dim aspParam As SqlParameter
				For Each aspParam In aspParams
					If (aspParam.ParameterName.StartsWith("@") = False) Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
					' Mixing parameter kinds is allowed. For example, "ABC%" for @ProductCode and
					' True for @POSKitItemExcludeIsActive give "[ProductCode] LIKE @ProductCode
					' AND [POSKitItemExcludeIsActive] = @POSKitItemExcludeIsActive".
					If TypeOf aspParam.Value Is String Then
						aslCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
					Else
						aslCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
					End If
				Next aspParam

				If (aslCriteria.Count > 0) Then strCmdText += " WHERE " & Join(aslCriteria.ToArray(), " AND ")
				Using sccCommand As SqlCommand = New SqlCommand(strCmdText, scConnection, stTransaction)
					sccCommand.CommandTimeout = 5
					sccCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(sccCommand)
						dtPOSKitItemExclude = New clsDtPOSKitItemExclude
						sdaDataAdapter.Fill(dtPOSKitItemExclude)
					End Using
				End Using
			Catch objException As Threading.ThreadAbortException
				clsTrace.Exception(objException)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataTable: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
			End Try
			Return dtPOSKitItemExclude
		End Using
	End Function

	''' <summary>
	''' Combines the LIKE filtering of GetDataTableLike with the checked ORDER BY of
	''' GetDataTableSort.
	''' </summary>
	Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, _
	 ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) _
	 As clsDtPOSKitItemExclude
		Using clsTrace As modPerformance.TraceObject = New modPerformance.TraceObject
			Dim dtPOSKitItemExclude As clsDtPOSKitItemExclude
			Try
				Dim aslCriteria As List(Of String) = New List(Of String)
				Const strCmdTextSelectFrom As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
				Dim strCmdText As String = strCmdTextSelectFrom

				Dim aspParam As SqlParameter
				For Each aspParam In aspParams
					If (aspParam.ParameterName.StartsWith("@") = False) Then _
					 Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)

					If TypeOf aspParam.Value Is String Then
						aslCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspParam.ParameterName)
					Else
						aslCriteria.Add("[" & aspParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspParam.ParameterName)
					End If
				Next aspParam

				If (aslCriteria.Count > 0) Then strCmdText += " WHERE " & Join(aslCriteria.ToArray(), " AND ")
				' The same EnsureSafeOrderByClause check guards the appended text here as in the
				' other Sort overloads.
				EnsureSafeOrderByClause(strOrderBy)
				strCmdText += " ORDER BY " & strOrderBy
				Using sccCommand As SqlCommand = New SqlCommand(strCmdText, scConnection, stTransaction)
					sccCommand.CommandTimeout = 5
					sccCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(sccCommand)
						dtPOSKitItemExclude = New clsDtPOSKitItemExclude
						sdaDataAdapter.Fill(dtPOSKitItemExclude)
					End Using
				End Using
			Catch objException As Threading.ThreadAbortException
				clsTrace.Exception(objException)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataTable: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
			End Try
			Return dtPOSKitItemExclude
		End Using
	End Function


	''' <summary>
	''' Returns a table holding the rows whose POSKitItemExcludeID equals the given Guid, or an
	''' empty table when there is no such row.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, _
	 ByVal guidPOSKitItemExcludeID As Guid) As clsDtPOSKitItemExclude
		Using clsTrace As modPerformance.TraceObject = New modPerformance.TraceObject
			Dim dtPOSKitItemExclude As clsDtPOSKitItemExclude
			Try
				Const strCmdText As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude] WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID"
				Using sccCommand As SqlCommand = New SqlCommand(strCmdText, scConnection, stTransaction)
					sccCommand.CommandTimeout = 5
					sccCommand.Parameters.AddWithValue("@POSKitItemExcludeID", guidPOSKitItemExcludeID)
					Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(sccCommand)
						dtPOSKitItemExclude = New clsDtPOSKitItemExclude
						sdaDataAdapter.Fill(dtPOSKitItemExclude)
					End Using
				End Using
			Catch objException As Threading.ThreadAbortException
				clsTrace.Exception(objException)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataTable: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
			End Try
			Return dtPOSKitItemExclude
		End Using
	End Function

	''' <summary>
	''' Filters on POSKitItemExcludeID and sorts the matching rows by strOrderBy.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, _
	 ByVal guidPOSKitItemExcludeID As Guid) As clsDtPOSKitItemExclude
		Using clsTrace As modPerformance.TraceObject = New modPerformance.TraceObject
			Dim dtPOSKitItemExclude As clsDtPOSKitItemExclude
			Try
				EnsureSafeOrderByClause(strOrderBy)
				' The ID parameter stays in a constant part of the text, and only the checked
				' strOrderBy is concatenated after it.
				Dim strCmdText As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude] WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID ORDER BY " & strOrderBy
				Using sccCommand As SqlCommand = New SqlCommand(strCmdText, scConnection, stTransaction)
					sccCommand.CommandTimeout = 5
					sccCommand.Parameters.AddWithValue("@POSKitItemExcludeID", guidPOSKitItemExcludeID)
					Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(sccCommand)
						dtPOSKitItemExclude = New clsDtPOSKitItemExclude
						sdaDataAdapter.Fill(dtPOSKitItemExclude)
					End Using
				End Using
			Catch objException As Threading.ThreadAbortException
				clsTrace.Exception(objException)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataTable: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
			End Try
			Return dtPOSKitItemExclude
		End Using
	End Function

#End Region

#Region " Public GetDataSet Methods "

	''' <summary>
	''' Fills a new typed dataset with every row of the table. The caller owns the returned dataset.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) _
	 As clsDsPOSKitItemExclude
		Using clsTrace As modPerformance.TraceObject = New modPerformance.TraceObject
			Dim dsPOSKitItemExclude As clsDsPOSKitItemExclude
			Try
				Const strCmdText As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
				Using sccCommand As SqlCommand = New SqlCommand(strCmdText, scConnection, stTransaction)
					sccCommand.CommandTimeout = 5
					Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(sccCommand)
						dsPOSKitItemExclude = New clsDsPOSKitItemExclude
						' With default table mappings, rows go into the dataset table named
						' "POSKitItemExclude". The name must match the typed dataset's table, or
						' Fill adds a new, separate table.
						sdaDataAdapter.Fill(dsPOSKitItemExclude, "POSKitItemExclude")
					End Using
				End Using
			Catch objException As Threading.ThreadAbortException
				clsTrace.Exception(objException)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataSet: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
			End Try
			Return dsPOSKitItemExclude
		End Using
	End Function

	''' <summary>
	''' Same as GetDataSet, sorted by strOrderBy after the sort check.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) _
	 As clsDsPOSKitItemExclude
		Using clsTrace As modPerformance.TraceObject = New modPerformance.TraceObject
			Dim dsPOSKitItemExclude As clsDsPOSKitItemExclude
			Try
				' A rejected clause is wrapped in the GetDataSet error message like any other
				' failure.
				EnsureSafeOrderByClause(strOrderBy)
				Dim strCmdText As String = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude] ORDER BY " & strOrderBy
				Using sccCommand As SqlCommand = New SqlCommand(strCmdText, scConnection, stTransaction)
					sccCommand.CommandTimeout = 5
					Using sdaDataAdapter As SqlDataAdapter = New SqlDataAdapter(sccCommand)
						dsPOSKitItemExclude = New clsDsPOSKitItemExclude
						sdaDataAdapter.Fill(dsPOSKitItemExclude, "POSKitItemExclude")
					End Using
				End Using
			Catch objException As Threading.ThreadAbortException
				clsTrace.Exception(objException)
				Throw
			Catch ex As Exception
				clsTrace.Exception(ex)
				Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataSet: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
			End Try
			Return dsPOSKitItemExclude
		End Using
	End Function

#End Region

	' Allows only column names, brackets, dots, commas and spaces (e.g. "[ProductCode] DESC, [POSKitItemID]") in an ORDER BY clause.
	Private Shared Sub EnsureSafeOrderByClause(ByVal strOrderBy As String)
		' Regex.IsMatch throws ArgumentNullException for a Nothing input, so Nothing returns here
		' without a match being attempted.
		If strOrderBy Is Nothing Then Return
		' The pattern takes only a comma-separated list of column names, each optionally followed
		' by ASC or DESC, so the clause cannot close the statement, start a comment, call a
		' function or run on into another statement. An empty string also passes.
		If Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
			' Every caller runs this inside its Try, so the exception reaches the caller wrapped,
			' with "Invalid ORDER BY clause: " and the rejected text after the method's own
			' prefix.
			Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
		End If
	End Sub

End Class

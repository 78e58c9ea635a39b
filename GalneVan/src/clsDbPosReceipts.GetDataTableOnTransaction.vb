' Reads rows from the PosReceipts table (ReceiptName, ReceiptSortOrder, ReceiptXslt) into the
' typed containers clsDsPosReceipts, clsDtPosReceipts and clsDrPosReceipts. Every method builds
' the same fixed SELECT, may append a WHERE clause built from the caller's SqlParameters
' (equality, or LIKE for string values in the *Like variants) and may append an ORDER BY. It then
' runs the query through a SqlDataAdapter with a 60-second timeout, enlisting the caller's
' transaction in all but the GetRecord pair. Each method runs inside a modPerformance.TraceObject,
' hands any exception to it and then rethrows that exception, wrapped in ApplicationException
' unless it is a thread abort.
Imports System.Data.SqlClient

NotInheritable Partial Public Class clsDbPosReceipts

#Region "Public Methods"

	''' <summary>
	''' Fills a new dataset's "PosReceipts" table without a transaction, so it must not be used on a
	''' connection that has a pending local transaction. SqlDataAdapter.Fill opens a closed
	''' connection and closes it again, but leaves an already open one open.
	''' </summary>
	Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosReceipts
		Using poTr As New modPerformance.TraceObject
			Try
				Dim strSelect As String
				Dim spParam As SqlClient.SqlParameter
				Dim astrFilters As New Generic.List(Of String)

				strSelect = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"
				For Each spParam In aspParams
					' This check runs inside the Try, so the ApplicationException it raises
					' reaches the general Catch below and is rethrown wrapped in a second
					' ApplicationException.
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' The column name is the parameter name with '@' trimmed from both ends, so
					' every parameter name must match a PosReceipts column; for example
					' "@ReceiptName" yields "[ReceiptName] = @ReceiptName".
					astrFilters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				' With no parameters, no WHERE is added and every row of the table is returned;
				' with two parameters, the filters are ANDed, e.g. "WHERE [ReceiptName] =
				' @ReceiptName AND [ReceiptSortOrder] = @ReceiptSortOrder".
				If astrFilters.Count > 0 Then
					strSelect &= " WHERE " & Join(astrFilters.ToArray, " AND ")
				End If

				Using cmCommand As New SqlClient.SqlCommand(strSelect, scConnection)
					' CommandTimeout is in seconds; every query in this class allows 60 seconds.
					cmCommand.CommandTimeout = 60
					' The same parameter objects whose names built the WHERE text are bound here,
					' so the placeholders in the SQL always have matching values. A SqlParameter
					' can belong to only one command's collection at a time, so callers need fresh
					' parameter objects for each call.
					cmCommand.Parameters.AddRange(aspParams)
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						GetRecord = New clsDsPosReceipts()
						' The table name "PosReceipts" is passed so the rows land in the dataset's
						' typed table of that name rather than in a default-named new table.
						daAdapter.Fill(GetRecord, "PosReceipts")
					End Using
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				' A thread abort is passed to the trace object and rethrown unchanged with Throw,
				' so it is not wrapped like other errors and keeps its stack trace.
				poTr.Exception(exThread)
				Throw
			Catch exError As Exception
				poTr.Exception(exError)
				' Any other error, including a SqlException or the missing-'@' check above, is
				' wrapped with the table name in the message and the original kept as
				' InnerException.
				Throw New ApplicationException("clsDbPosReceipts.GetRecord: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
			End Try
		End Using
	End Function

	''' <summary>
	''' Same as GetRecord, except that parameters holding a String value are matched with LIKE, so
	''' the caller supplies any wildcards in the value.
	''' </summary>
	Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosReceipts
		Using poTr As New modPerformance.TraceObject
			Try
				Dim strSelect As String
				Dim spParam As SqlClient.SqlParameter
				Dim astrFilters As New Generic.List(Of String)

				strSelect = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' The operator is chosen from the runtime type of Value: a String such as
					' "Kit%" gives "[ReceiptName] LIKE @ReceiptName", while an Integer for
					' @ReceiptSortOrder or a DBNull value gives "=".
					If TypeOf spParam.Value Is String Then
						astrFilters.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						astrFilters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If astrFilters.Count > 0 Then
					strSelect &= " WHERE " & Join(astrFilters.ToArray, " AND ")
				End If

				Using cmCommand As New SqlClient.SqlCommand(strSelect, scConnection)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddRange(aspParams)
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						GetRecordLike = New clsDsPosReceipts()
						daAdapter.Fill(GetRecordLike, "PosReceipts")
					End Using
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				poTr.Exception(exThread)
				Throw
			Catch exError As Exception
				poTr.Exception(exError)
				Throw New ApplicationException("clsDbPosReceipts.GetRecord: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns the first row of the whole table, or Nothing if the table is empty. Because no ORDER
	''' BY is given, which row comes first is whatever order the server returns.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection _
	 , ByVal stTransaction As SqlClient.SqlTransaction _
	  ) As clsDrPosReceipts
		Using poTr As New modPerformance.TraceObject
			' Nothing is the result whenever the query returns no rows.
			GetDataRow = Nothing
			Try
				Dim strSelect As String

				strSelect = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"

				' Passing stTransaction lets the command run on a connection with a pending local
				' transaction; SqlClient rejects a command without it there. It may be Nothing
				' when the connection has no transaction.
				Using cmCommand As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						Using dtDataTable As New clsDtPosReceipts
							daAdapter.Fill(dtDataTable)
							' Only row 0 is returned; any further matching rows are ignored.
							If dtDataTable.Rows.Count > 0 Then
								GetDataRow = dtDataTable.Rows(0)
							End If
						End Using
					End Using
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				poTr.Exception(exThread)
				Throw
			Catch exError As Exception
				poTr.Exception(exError)
				Throw New ApplicationException("clsDbPosReceipts.GetDataRow: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
			End Try
		End Using
	End Function

	''' <summary>
	''' Filters by column equality as GetRecord does, within the given transaction, and returns only
	''' the first matching row or Nothing when none match; with no parameters it behaves like the
	''' overload above.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection _
	 , ByVal stTransaction As SqlClient.SqlTransaction _
	 , ByVal ParamArray aspParams() As SqlClient.SqlParameter _
	  ) As clsDrPosReceipts
		Using poTr As New modPerformance.TraceObject
			GetDataRow = Nothing
			Try
				Dim strSelect As String
				Dim spParam As SqlClient.SqlParameter
				Dim astrFilters As New Generic.List(Of String)

				strSelect = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					astrFilters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If astrFilters.Count > 0 Then
					strSelect &= " WHERE " & Join(astrFilters.ToArray, " AND ")
				End If

				Using cmCommand As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddRange(aspParams)
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						Using dtDataTable As New clsDtPosReceipts
							daAdapter.Fill(dtDataTable)
							If dtDataTable.Rows.Count > 0 Then
								GetDataRow = dtDataTable.Rows(0)
							End If
						End Using
					End Using
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				poTr.Exception(exThread)
				Throw
			Catch exError As Exception
				poTr.Exception(exError)
				Throw New ApplicationException("clsDbPosReceipts.GetDataRow: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
			End Try
		End Using
	End Function

	''' <summary>
	''' Combines the LIKE-for-strings filtering of GetRecordLike with the first-row-or-Nothing
	''' result of GetDataRow. A pattern such as "A%" can match many receipts, and only one unordered
	''' row comes back.
	''' </summary>
	Friend Shared Function GetDataRowLike(ByVal scConnection As SqlClient.SqlConnection _
	 , ByVal stTransaction As SqlClient.SqlTransaction _
	 , ByVal ParamArray aspParams() As SqlClient.SqlParameter _
	  ) As clsDrPosReceipts
		Using poTr As New modPerformance.TraceObject
			GetDataRowLike = Nothing
			Try
				Dim strSelect As String
				Dim spParam As SqlClient.SqlParameter
				Dim astrFilters As New Generic.List(Of String)

				strSelect = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf spParam.Value Is String Then
						astrFilters.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						astrFilters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If astrFilters.Count > 0 Then
					strSelect &= " WHERE " & Join(astrFilters.ToArray, " AND ")
				End If

				Using cmCommand As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddRange(aspParams)
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						Using dtDataTable As New clsDtPosReceipts
							daAdapter.Fill(dtDataTable)
							If dtDataTable.Rows.Count > 0 Then
								GetDataRowLike = dtDataTable.Rows(0)
							End If
						End Using
					End Using
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				poTr.Exception(exThread)
				Throw
			Catch exError As Exception
				poTr.Exception(exError)
				Throw New ApplicationException("clsDbPosReceipts.GetDataRow: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
			End Try
		End Using
	End Function

	''' <summary>
	''' Looks up a receipt by exact ReceiptName within the transaction and returns the first match
	''' or Nothing.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection _
	 , ByVal stTransaction As SqlClient.SqlTransaction _
	 , ByVal strReceiptName As String _
	  ) As clsDrPosReceipts
		Using poTr As New modPerformance.TraceObject
			GetDataRow = Nothing
			Try
				Dim strSelect As String

				strSelect = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt]" _
				 & " FROM [PosReceipts]" _
				 & " WHERE [ReceiptName] = @ReceiptName"

				Using cmCommand As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					' AddWithValue infers the SQL type from the String value. A Nothing name
					' leaves the parameter without a value, which SQL Server reports as a missing
					' parameter, so callers must pass a non-Nothing string.
					cmCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						Using dtDataTable As New clsDtPosReceipts
							daAdapter.Fill(dtDataTable)
							If dtDataTable.Rows.Count > 0 Then
								GetDataRow = dtDataTable.Rows(0)
							End If
						End Using
					End Using
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				poTr.Exception(exThread)
				Throw
			Catch exError As Exception
				poTr.Exception(exError)
				Throw New ApplicationException("clsDbPosReceipts.GetDataRow: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns every row of the table, unfiltered and unordered, read within the given transaction;
	''' an empty table gives an empty clsDtPosReceipts, never Nothing.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection _
	 , ByVal stTransaction As SqlClient.SqlTransaction _
	  ) As clsDtPosReceipts
		Using poTr As New modPerformance.TraceObject
			Try
				Dim strSelect As String

				strSelect = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"

				Using cmCommand As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						GetDataTable = New clsDtPosReceipts
						daAdapter.Fill(GetDataTable)
					End Using
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				poTr.Exception(exThread)
				Throw
			Catch exError As Exception
				poTr.Exception(exError)
				Throw New ApplicationException("clsDbPosReceipts.GetDataTable: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
			End Try
		End Using
	End Function

	''' <summary>
	''' strOrderBy is appended to the SQL text as given, so it must be a valid ORDER BY list of
	''' these columns, for example "[ReceiptSortOrder], [ReceiptName]".
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String _
	 , ByVal scConnection As SqlClient.SqlConnection _
	 , ByVal stTransaction As SqlClient.SqlTransaction _
	  ) As clsDtPosReceipts
		Using poTr As New modPerformance.TraceObject
			Try
				Dim strSelect As String

				' When strOrderBy is Nothing or empty, "ORDER BY (SELECT NULL)" keeps the
				' statement valid while imposing no particular order.
				strSelect = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmCommand As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						GetDataTableSort = New clsDtPosReceipts
						daAdapter.Fill(GetDataTableSort)
					End Using
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				poTr.Exception(exThread)
				Throw
			Catch exError As Exception
				poTr.Exception(exError)
				Throw New ApplicationException("clsDbPosReceipts.GetDataTable: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns all rows matching every parameter by equality within the transaction, building the
	''' WHERE clause exactly as GetRecord does; with an empty parameter array it returns the whole
	''' table.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection _
	 , ByVal stTransaction As SqlClient.SqlTransaction _
	 , ByVal ParamArray aspParams() As SqlClient.SqlParameter _
	  ) As clsDtPosReceipts
		Using poTr As New modPerformance.TraceObject
			Try
				Dim strSelect As String
				Dim spParam As SqlClient.SqlParameter
				Dim astrFilters As New Generic.List(Of String)

				strSelect = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					astrFilters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If astrFilters.Count > 0 Then
					strSelect &= " WHERE " & Join(astrFilters.ToArray, " AND ")
				End If

				Using cmCommand As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddRange(aspParams)
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						GetDataTable = New clsDtPosReceipts
						daAdapter.Fill(GetDataTable)
					End Using
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				poTr.Exception(exThread)
				Throw
			Catch exError As Exception
				poTr.Exception(exError)
				Throw New ApplicationException("clsDbPosReceipts.GetDataTable: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
			End Try
		End Using
	End Function

	''' <summary>
	''' Adds the ordering of GetDataTableSort to the equality filtering of GetDataTable. The
	''' strOrderBy text is appended to the SQL as given, so the rule in the summary above applies
	''' here too.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String _
	 , ByVal scConnection As SqlClient.SqlConnection _
	 , ByVal stTransaction As SqlClient.SqlTransaction _
	 , ByVal ParamArray aspParams() As SqlClient.SqlParameter _
	  ) As clsDtPosReceipts
		Using poTr As New modPerformance.TraceObject
			Try
				Dim strSelect As String
				Dim spParam As SqlClient.SqlParameter
				Dim astrFilters As New Generic.List(Of String)

				strSelect = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					astrFilters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If astrFilters.Count > 0 Then
					strSelect &= " WHERE " & Join(astrFilters.ToArray, " AND ")
				End If
				' ORDER BY is appended after the WHERE clause, as SQL syntax requires; an empty
				' strOrderBy falls back to "(SELECT NULL)". For example, "[ReceiptSortOrder]" with
				' one name parameter gives "... WHERE [ReceiptName] = @ReceiptName ORDER BY
				' [ReceiptSortOrder]".
				strSelect &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmCommand As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddRange(aspParams)
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						GetDataTableSort = New clsDtPosReceipts
						daAdapter.Fill(GetDataTableSort)
					End Using
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				poTr.Exception(exThread)
				Throw
			Catch exError As Exception
				poTr.Exception(exError)
				Throw New ApplicationException("clsDbPosReceipts.GetDataTable: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns all rows matching the parameters within the transaction, using LIKE for String
	''' values and "=" for everything else, as GetRecordLike does.
	''' </summary>
	Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection _
	 , ByVal stTransaction As SqlClient.SqlTransaction _
	 , ByVal ParamArray aspParams() As SqlClient.SqlParameter _
	  ) As clsDtPosReceipts
		Using poTr As New modPerformance.TraceObject
			Try
				Dim strSelect As String
				Dim spParam As SqlClient.SqlParameter
				Dim astrFilters As New Generic.List(Of String)

				strSelect = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf spParam.Value Is String Then
						astrFilters.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						astrFilters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If astrFilters.Count > 0 Then
					strSelect &= " WHERE " & Join(astrFilters.ToArray, " AND ")
				End If

				Using cmCommand As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddRange(aspParams)
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						GetDataTableLike = New clsDtPosReceipts
						daAdapter.Fill(GetDataTableLike)
					End Using
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				poTr.Exception(exThread)
				Throw
			Catch exError As Exception
				poTr.Exception(exError)
				Throw New ApplicationException("clsDbPosReceipts.GetDataTable: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
			End Try
		End Using
	End Function

	''' <summary>
	''' The LIKE filtering of GetDataTableLike followed by the caller's ORDER BY text, which is
	''' inserted into the SQL unchanged.
	''' </summary>
	Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String _
	 , ByVal scConnection As SqlClient.SqlConnection _
	 , ByVal stTransaction As SqlClient.SqlTransaction _
	 , ByVal ParamArray aspParams() As SqlClient.SqlParameter _
	  ) As clsDtPosReceipts
		Using poTr As New modPerformance.TraceObject
			Try
				Dim strSelect As String
				Dim spParam As SqlClient.SqlParameter
				Dim astrFilters As New Generic.List(Of String)

				strSelect = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"
				For Each spParam In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					If TypeOf spParam.Value Is String Then
						astrFilters.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						astrFilters.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If astrFilters.Count > 0 Then
					strSelect &= " WHERE " & Join(astrFilters.ToArray, " AND ")
				End If
				' The sort is applied only after the LIKE and equality filters, so the order
				' covers the matching rows alone.
				strSelect &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmCommand As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddRange(aspParams)
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						GetDataTableLikeSort = New clsDtPosReceipts
						daAdapter.Fill(GetDataTableLikeSort)
					End Using
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				poTr.Exception(exThread)
				Throw
			Catch exError As Exception
				poTr.Exception(exError)
				Throw New ApplicationException("clsDbPosReceipts.GetDataTable: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
			End Try
		End Using
	End Function

	''' <summary>
	''' Returns all rows whose ReceiptName equals strReceiptName, as a table rather than a single
	''' row, within the transaction.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection _
	 , ByVal stTransaction As SqlClient.SqlTransaction _
	 , ByVal strReceiptName As String _
	  ) As clsDtPosReceipts
		Using poTr As New modPerformance.TraceObject
			Try
				Dim strSelect As String

				strSelect = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt]" _
				 & " FROM [PosReceipts]" _
				 & " WHERE [ReceiptName] = @ReceiptName"

				Using cmCommand As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					' As in GetDataRow, the name must not be Nothing; an unknown name simply
					' yields an empty table.
					cmCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						GetDataTable = New clsDtPosReceipts
						daAdapter.Fill(GetDataTable)
					End Using
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				poTr.Exception(exThread)
				Throw
			Catch exError As Exception
				poTr.Exception(exError)
				Throw New ApplicationException("clsDbPosReceipts.GetDataTable: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
			End Try
		End Using
	End Function

	''' <summary>
	''' Exact-name lookup like the overload above, with the caller's ORDER BY text appended; the
	''' ordering only matters if several rows share the name.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String _
	 , ByVal scConnection As SqlClient.SqlConnection _
	 , ByVal stTransaction As SqlClient.SqlTransaction _
	 , ByVal strReceiptName As String _
	  ) As clsDtPosReceipts
		Using poTr As New modPerformance.TraceObject
			Try
				Dim strSelect As String

				' "+" here joins two strings just as "&" does, because both operands are String.
				' The resulting text ends "WHERE [ReceiptName] = @ReceiptName ORDER BY " followed
				' by strOrderBy, or by "(SELECT NULL)" when strOrderBy is empty.
				strSelect = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt]" _
				 & " FROM [PosReceipts]" _
				 & " WHERE [ReceiptName] = @ReceiptName" _
				 & " ORDER BY " + If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cmCommand As New SqlClient.SqlCommand(strSelect, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					' The single @ReceiptName parameter matches the one placeholder in the fixed
					' WHERE clause.
					cmCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						GetDataTableSort = New clsDtPosReceipts
						daAdapter.Fill(GetDataTableSort)
					End Using
				End Using
			Catch exThread As System.Threading.ThreadAbortException
				poTr.Exception(exThread)
				Throw
			Catch exError As Exception
				poTr.Exception(exError)
				Throw New ApplicationException("clsDbPosReceipts.GetDataTable: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
			End Try
		End Using
	End Function

#End Region

End Class

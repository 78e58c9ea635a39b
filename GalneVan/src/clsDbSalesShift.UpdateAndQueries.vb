' Reads and writes rows of the SalesShift table through ADO.NET commands, as shared members of
' clsDbSalesShift. The three Update overloads run on a connection and transaction the caller
' already holds, so their writes commit or roll back with the caller's other work. Every read
' method instead opens, uses and closes its own connection from g_strConnectionString. The
' filtered reads and the ParamArray update turn each SqlParameter name into a column name, so
' callers must name parameters after columns. All members report a failure to TraceObject and
' rethrow it, wrapping any error other than a thread abort in an ApplicationException that keeps
' the original as its inner exception.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSalesShift

	''' <summary>
	''' Update row in existing SqlTransaction.
	''' </summary>
	Friend Shared Sub Update(scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldSalesShiftID As Int64, dtfldSalesShiftOpenDate As Date, dtfldSalesShiftCloseDate As Date, blnfldSalesShiftClosed As Boolean, strfldSalesShiftComputerName As String, strfldSalesShiftNote As String, blnfldSalesShiftExported As Boolean?)
		' The TraceObject lives for the whole call so that both Catch blocks can report to it
		' before the exception leaves the method.
		Using objTrace As New TraceObject()
			Try
				' Every column except the key is overwritten, so a caller that changes one field
				' must still pass the current values of the rest. No affected-row count is
				' checked, so an ID that matches nothing completes without error.
				Dim strSQL As String = "UPDATE [SalesShift]" &
				                       " SET [fldSalesShiftOpenDate] = @fldSalesShiftOpenDate" &
				                       ", [fldSalesShiftCloseDate] = @fldSalesShiftCloseDate" &
				                       ", [fldSalesShiftClosed] = @fldSalesShiftClosed" &
				                       ", [fldSalesShiftComputerName] = @fldSalesShiftComputerName" &
				                       ", [fldSalesShiftNote] = @fldSalesShiftNote" &
				                       ", [fldSalesShiftExported] = @fldSalesShiftExported" &
				                       " WHERE [fldSalesShiftID] = @fldSalesShiftID"
				' Passing stTransaction enlists the command in the caller's transaction.
				' scConnection must already be open and must own stTransaction, because SqlClient
				' rejects a command on a connection with a pending transaction unless that
				' transaction is set.
				Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					' Sixty seconds replaces the SqlCommand default of thirty.
					cmdCommand.CommandTimeout = 60
					' SqlClient binds parameters by name, so the order of the Add calls does not
					' have to follow the order of the placeholders in the SQL text.
					cmdCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
					cmdCommand.Parameters.Add("@fldSalesShiftOpenDate", SqlDbType.DateTime).Value = dtfldSalesShiftOpenDate
					cmdCommand.Parameters.Add("@fldSalesShiftCloseDate", SqlDbType.DateTime).Value = dtfldSalesShiftCloseDate
					cmdCommand.Parameters.Add("@fldSalesShiftClosed", SqlDbType.Bit).Value = blnfldSalesShiftClosed
					cmdCommand.Parameters.Add("@fldSalesShiftComputerName", SqlDbType.VarChar).Value = strfldSalesShiftComputerName
					' Only the note and the exported flag are mapped to DBNull.Value here, so a
					' Nothing note is stored as SQL NULL rather than as an empty string.
					If (strfldSalesShiftNote Is Nothing) Then
						cmdCommand.Parameters.Add("@fldSalesShiftNote", SqlDbType.VarChar).Value = DBNull.Value
					Else
						cmdCommand.Parameters.Add("@fldSalesShiftNote", SqlDbType.VarChar).Value = strfldSalesShiftNote
					End If
					' A Boolean? with no value becomes SQL NULL, so through this overload the
					' column can hold true, false or NULL.
					If blnfldSalesShiftExported Is Nothing Then
						cmdCommand.Parameters.Add("@fldSalesShiftExported", SqlDbType.Bit).Value = DBNull.Value
					Else
						cmdCommand.Parameters.Add("@fldSalesShiftExported", SqlDbType.Bit).Value = blnfldSalesShiftExported
					End If
					cmdCommand.ExecuteNonQuery()
				End Using
			Catch ex As Threading.ThreadAbortException
				' A thread abort is traced and rethrown unchanged, so callers see the original
				' exception type and not an ApplicationException.
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				' Any other failure, SQL errors included, is rethrown with the table name and the
				' original message prepended, and the original is kept as InnerException.
				Throw New ApplicationException("clsDbSalesShift.Update: Error updating record in table ""SalesShift"": " & ex.Message, ex)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Update row in existing SqlTransaction.
	''' </summary>
	''' <param name="drRow">DataRow containing values for Update record in table ""SalesShift"".</param>
	Friend Shared Sub Update(scConnection As SqlConnection, stTransaction As SqlTransaction, drRow As clsDrSalesShift)
		Using objTrace As New TraceObject()
			Try
				Dim strSQL As String = "UPDATE [SalesShift]" &
				                       " SET [fldSalesShiftOpenDate] = @fldSalesShiftOpenDate" &
				                       ", [fldSalesShiftCloseDate] = @fldSalesShiftCloseDate" &
				                       ", [fldSalesShiftClosed] = @fldSalesShiftClosed" &
				                       ", [fldSalesShiftComputerName] = @fldSalesShiftComputerName" &
				                       ", [fldSalesShiftNote] = @fldSalesShiftNote" &
				                       ", [fldSalesShiftExported] = @fldSalesShiftExported" &
				                       " WHERE [fldSalesShiftID] = @fldSalesShiftID"
				Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdCommand.CommandTimeout = 60
					' Values come from the row through the field-name constants. A null column in
					' the row therefore arrives as DBNull.Value and is written as SQL NULL without
					' the explicit checks of the overload above.
					cmdCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow(FieldNamefldSalesShiftID)
					cmdCommand.Parameters.Add("@fldSalesShiftOpenDate", SqlDbType.DateTime).Value = drRow(FieldNamefldSalesShiftOpenDate)
					cmdCommand.Parameters.Add("@fldSalesShiftCloseDate", SqlDbType.DateTime).Value = drRow(FieldNamefldSalesShiftCloseDate)
					cmdCommand.Parameters.Add("@fldSalesShiftClosed", SqlDbType.Bit).Value = drRow(FieldNamefldSalesShiftClosed)
					cmdCommand.Parameters.Add("@fldSalesShiftComputerName", SqlDbType.VarChar).Value = drRow(FieldNamefldSalesShiftComputerName)
					cmdCommand.Parameters.Add("@fldSalesShiftNote", SqlDbType.VarChar).Value = drRow(FieldNamefldSalesShiftNote)
					cmdCommand.Parameters.Add("@fldSalesShiftExported", SqlDbType.Bit).Value = drRow(FieldNamefldSalesShiftExported)
					' Only the database is written; the DataRow's values and RowState are left
					' exactly as they were.
					cmdCommand.ExecuteNonQuery()
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.Update: Error updating record in table ""SalesShift"": " & ex.Message, ex)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Update row in existing SqlTransaction.
	''' </summary>
	''' <param name="aspParams">Array of SqlParameter values to update.</param>
	Friend Shared Sub Update(scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldSalesShiftID As Int64, ParamArray aspParams As SqlParameter())
		Using objTrace As New TraceObject()
			Dim strSQL As String
			' Collects one "[column] = @column" assignment per caller parameter, in the order the
			' caller passed them.
			Dim asColumns As New List(Of String)
			Try
				For Each spThis As SqlParameter In aspParams
					' The check runs inside the Try, so this ApplicationException is caught below
					' and wrapped again, and the final message starts with the Update prefix.
					If Not spThis.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spThis.ParameterName)
					' For example, a parameter named "@fldSalesShiftNote" yields
					' "[fldSalesShiftNote] = @fldSalesShiftNote". The name becomes part of the SQL
					' text, so it must be an actual column of SalesShift.
					asColumns.Add("[" & spThis.ParameterName.TrimStart("@"c) & "] = " & spThis.ParameterName)
				Next
				' With @fldSalesShiftClosed and @fldSalesShiftCloseDate the statement becomes
				' "UPDATE [SalesShift] SET [fldSalesShiftClosed] = @fldSalesShiftClosed,
				' [fldSalesShiftCloseDate] = @fldSalesShiftCloseDate WHERE [fldSalesShiftID] =
				' @fldSalesShiftID". With no parameters the SET list is empty, the server rejects
				' the statement, and the error surfaces as the wrapped ApplicationException.
				strSQL = "UPDATE [SalesShift] SET " & String.Join(", ", asColumns.ToArray) & " WHERE [fldSalesShiftID] = @fldSalesShiftID"
				Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
					cmdCommand.CommandTimeout = 60
					' The key is bound from lngfldSalesShiftID, separately from the values in the
					' SET list.
					cmdCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
					' AddRange attaches the caller's SqlParameter objects themselves, not copies.
					' SqlClient throws if any of them still belongs to another command's parameter
					' collection.
					cmdCommand.Parameters.AddRange(aspParams)
					cmdCommand.ExecuteNonQuery()
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.Update: Error updating record in table ""SalesShift"": " & ex.Message, ex)
			End Try
		End Using
	End Sub


	''' <summary>
	''' Returns single DataRow containing table ""SalesShift"" data.
	''' </summary>
	''' <returns>Single DataRow containing table 'SalesShift' data. Returns null if not found.</returns>
	Friend Shared Function GetDataRow() As clsDrSalesShift
		Using objTrace As New TraceObject()
			Dim drReturn As clsDrSalesShift = Nothing
			Try
				' There is no WHERE and no ORDER BY, so the whole table is read and the first row
				' the server returns is kept. When the table holds more than one row, the server
				' decides which row that is.
				Dim strSQL As String = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"

				' Each read opens its own connection and runs outside any transaction the caller
				' holds.
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using cmdCommand As New SqlCommand(strSQL, scConnection)
						cmdCommand.CommandTimeout = 60
						Using daAdapter As New SqlDataAdapter(cmdCommand)
							Using dtTable As New clsDtSalesShift
								' The connection is already open, and Fill leaves it in the state
								' it found it.
								daAdapter.Fill(dtTable)
								If dtTable.Rows.Count > 0 Then
									' The cast succeeds only if clsDtSalesShift creates its rows
									' as clsDrSalesShift; otherwise the InvalidCastException is
									' wrapped like any other error.
									drReturn = CType(dtTable.Rows(0), clsDbSalesShift.clsDrSalesShift)
								End If
							End Using
						End Using
					End Using
					' Close is called explicitly on the normal path, while the enclosing Using
					' also closes the connection when an exception leaves early.
					scConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.GetDataRow: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
			End Try
			' drReturn stays Nothing when no row came back, which is how callers detect that
			' nothing was found.
			Return drReturn
		End Using
	End Function


	''' <summary>
	''' Returns DataRow containing single table 'SalesShift' record using provided SqlParameter where clause arguments.
	''' </summary>
	''' <param name="aspParams">Array of SqlParameter arguments for SELECT statement WHERE clause.</param>
	''' <returns>Single DataRow containing table ""SalesShift"" selected by passed WHERE clause arguments. Returns null if not found.</returns>
	Friend Shared Function GetDataRow(ParamArray aspParams As SqlParameter()) As clsDrSalesShift
		Using objTrace As New TraceObject()
			Dim drReturn As clsDrSalesShift = Nothing
			Try
				Dim strSQL As String
				' Holds one equality condition per parameter, later joined with AND.
				Dim asColumns As New List(Of String)

				strSQL = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"
				For Each spThis As SqlParameter In aspParams
					If Not spThis.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spThis.ParameterName)
					' Trim strips '@' from both ends, where TrimStart in the Update overload
					' strips it only from the start. For a name such as "@fldSalesShiftClosed"
					' both give the same column.
					asColumns.Add("[" & spThis.ParameterName.Trim("@"c) & "] = " & spThis.ParameterName)
				Next
				' For example, @fldSalesShiftClosed = False and @fldSalesShiftExported = False
				' give "WHERE [fldSalesShiftClosed] = @fldSalesShiftClosed AND
				' [fldSalesShiftExported] = @fldSalesShiftExported". With no parameters the WHERE
				' clause is left out, and the call returns the same row as the parameterless
				' GetDataRow.
				If asColumns.Count > 0 Then strSQL &= " WHERE " & Join(asColumns.ToArray, " AND ")

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using cmdCommand As New SqlCommand(strSQL, scConnection)
						cmdCommand.CommandTimeout = 60
						cmdCommand.Parameters.AddRange(aspParams)
						Using daAdapter As New SqlDataAdapter(cmdCommand)
							Using dtTable As New clsDtSalesShift
								daAdapter.Fill(dtTable)
								If dtTable.Rows.Count > 0 Then
									' Only the first matching row is returned. Any further matches
									' are read into dtTable and dropped.
									drReturn = CType(dtTable.Rows(0), clsDbSalesShift.clsDrSalesShift)
								End If
							End Using
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.GetDataRow: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
			End Try
			Return drReturn
		End Using
	End Function


	''' <summary>
	''' Returns DataRow containing single table 'SalesShift' record using provided SqlParameter where clause arguments with LIKE syntax for strings.
	''' </summary>
	''' <param name="aspParams">Array of SqlParameter arguments for SELECT statement WHERE clause.</param>
	''' <returns>Single DataRow containing table ""SalesShift"" selected by passed WHERE clause arguments. Returns null if not found.</returns>
	Friend Shared Function GetDataRowLike(ParamArray aspParams As SqlParameter()) As clsDrSalesShift
		Using objTrace As New TraceObject()
			Dim drReturn As clsDrSalesShift = Nothing
			Try
				Dim strSQL As String
				Dim asColumns As New List(Of String)

				strSQL = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"
				For Each spThis As SqlParameter In aspParams
					If Not spThis.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spThis.ParameterName)
					' The choice follows the runtime type of Value, not its SqlDbType: a String
					' gets LIKE, and anything else, DBNull included, gets "=". Wildcards come from
					' the caller. For example, the value "PC%" for @fldSalesShiftComputerName
					' matches every name that starts with PC, while a string with no wildcard acts
					' much like equality.
					If TypeOf spThis.Value Is String Then
						asColumns.Add("[" & spThis.ParameterName.Trim("@"c) & "] LIKE " & spThis.ParameterName)
					Else
						asColumns.Add("[" & spThis.ParameterName.Trim("@"c) & "] = " & spThis.ParameterName)
					End If
				Next
				' Conditions are combined with AND exactly as in GetDataRow, and no parameters
				' means no WHERE clause.
				If asColumns.Count > 0 Then strSQL &= " WHERE " & Join(asColumns.ToArray, " AND ")

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using cmdCommand As New SqlCommand(strSQL, scConnection)
						cmdCommand.CommandTimeout = 60
						cmdCommand.Parameters.AddRange(aspParams)
						Using daAdapter As New SqlDataAdapter(cmdCommand)
							Using dtTable As New clsDtSalesShift
								daAdapter.Fill(dtTable)
								If dtTable.Rows.Count > 0 Then
									drReturn = CType(dtTable.Rows(0), clsDbSalesShift.clsDrSalesShift)
								End If
							End Using
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.GetDataRow: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
			End Try
			Return drReturn
		End Using
	End Function


	''' <summary>
	''' Returns single DataRow containing table ""SalesShift"" data.
	''' </summary>
	''' <returns>Single DataRow containing table 'SalesShift' data. Returns null if not found.</returns>
	Friend Shared Function GetDataRow(lngfldSalesShiftID As Int64) As clsDrSalesShift
		Using objTrace As New TraceObject()
			Dim drReturn As clsDrSalesShift = Nothing
			Try
				Dim strSQL As String = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift] WHERE [fldSalesShiftID] = @fldSalesShiftID"

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using cmdCommand As New SqlCommand(strSQL, scConnection)
						cmdCommand.CommandTimeout = 60
						' AddWithValue infers BigInt from the Int64 argument, the same type the
						' Update overloads set explicitly for the key.
						cmdCommand.Parameters.AddWithValue("@fldSalesShiftID", lngfldSalesShiftID)
						Using daAdapter As New SqlDataAdapter(cmdCommand)
							Using dtTable As New clsDtSalesShift
								daAdapter.Fill(dtTable)
								' No match returns Nothing; if several rows match, the first one
								' is taken.
								If dtTable.Rows.Count > 0 Then
									drReturn = CType(dtTable.Rows(0), clsDbSalesShift.clsDrSalesShift)
								End If
							End Using
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.GetDataRow: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
			End Try
			Return drReturn
		End Using
	End Function


	''' <summary>
	''' Returns complete DataTable containing table ""SalesShift"" data.
	''' </summary>
	''' <returns>DataTable containing table 'SalesShift' data.</returns>
	Friend Shared Function GetDataTable() As clsDtSalesShift
		Using objTrace As New TraceObject()
			' dtReturn is assigned only inside the Try. Every failure path throws, so the Return
			' below never sees it unassigned.
			Dim dtReturn As clsDtSalesShift
			Try
				Dim strSQL As String = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using cmdCommand As New SqlCommand(strSQL, scConnection)
						cmdCommand.CommandTimeout = 60
						Using daAdapter As New SqlDataAdapter(cmdCommand)
							' The table is created just before Fill and is not disposed here,
							' because ownership passes to the caller. An empty SalesShift table
							' gives a table with zero rows, not Nothing.
							dtReturn = New clsDtSalesShift
							daAdapter.Fill(dtReturn)
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.GetDataTable: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
			End Try
			Return dtReturn
		End Using
	End Function


	''' <summary>
	''' Returns complete DataTable containing table ""SalesShift"" data ordered by passed string.
	''' </summary>
	''' <param name="strOrderBy">String containing statement for the ORDER BY clause.</param>
	''' <returns>DataTable containing table 'SalesShift' data.</returns>
	Friend Shared Function GetDataTableSort(strOrderBy As String) As clsDtSalesShift
		Using objTrace As New TraceObject()
			Dim dtReturn As clsDtSalesShift
			Try
				' strOrderBy is inserted as text, not as a parameter, so it must be a valid ORDER
				' BY list such as "[fldSalesShiftOpenDate] DESC".
				Dim strSQL As String = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using cmdCommand As New SqlCommand(strSQL, scConnection)
						cmdCommand.CommandTimeout = 60
						Using daAdapter As New SqlDataAdapter(cmdCommand)
							dtReturn = New clsDtSalesShift
							daAdapter.Fill(dtReturn)
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.GetDataTable: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
			End Try
			Return dtReturn
		End Using
	End Function


	''' <summary>
	''' Returns DataTable containing table ""SalesShift"" table data using provided SqlParameter where clause arguments.
	''' </summary>
	''' <param name="aspParams">Array of SqlParameter arguments for SELECT statement WHERE clause.</param>
	''' <returns>DataTable containing table 'SalesShift' data from records matching WHERE clause arguments.</returns>
	Friend Shared Function GetDataTable(ParamArray aspParams As SqlParameter()) As clsDtSalesShift
		Using objTrace As New TraceObject()
			Dim dtReturn As clsDtSalesShift
			Try
				Dim strSQL As String
				Dim asColumns As New List(Of String)

				strSQL = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"
				For Each spThis As SqlParameter In aspParams
					If Not spThis.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spThis.ParameterName)
					asColumns.Add("[" & spThis.ParameterName.Trim("@"c) & "] = " & spThis.ParameterName)
				Next
				' Unlike the GetDataRow overloads, this keeps every matching row, and with no
				' parameters it returns the whole table.
				If asColumns.Count > 0 Then strSQL &= " WHERE " & Join(asColumns.ToArray, " AND ")

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using cmdCommand As New SqlCommand(strSQL, scConnection)
						cmdCommand.CommandTimeout = 60
						' The same SqlParameter objects the caller passed are attached, so they
						' cannot be reused on another command while this one holds them.
						cmdCommand.Parameters.AddRange(aspParams)
						Using daAdapter As New SqlDataAdapter(cmdCommand)
							dtReturn = New clsDtSalesShift
							daAdapter.Fill(dtReturn)
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.GetDataTable: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
			End Try
			Return dtReturn
		End Using
	End Function


	''' <summary>
	''' Returns DataTable containing table ""SalesShift"" table data ordered by passed string using provided SqlParameter where clause arguments.
	''' </summary>
	''' <param name="strOrderBy">String containing statement for the ORDER BY clause.</param>
	''' <param name="aspParams">Array of SqlParameter arguments for SELECT statement WHERE clause.</param>
	''' <returns>DataTable containing table 'SalesShift' data from records matching WHERE clause arguments.</returns>
	Friend Shared Function GetDataTableSort(strOrderBy As String, ParamArray aspParams As SqlParameter()) As clsDtSalesShift
		Using objTrace As New TraceObject()
			Dim dtReturn As clsDtSalesShift
			Try
				Dim strSQL As String
				Dim asColumns As New List(Of String)

				strSQL = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"
				For Each spThis As SqlParameter In aspParams
					If Not spThis.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spThis.ParameterName)
					asColumns.Add("[" & spThis.ParameterName.Trim("@"c) & "] = " & spThis.ParameterName)
				Next
				' The WHERE clause must be appended before ORDER BY for the statement to be valid.
				If asColumns.Count > 0 Then strSQL &= " WHERE " & Join(asColumns.ToArray, " AND ")
				' For example, strOrderBy "[fldSalesShiftOpenDate] DESC" with @fldSalesShiftClosed
				' gives "... WHERE [fldSalesShiftClosed] = @fldSalesShiftClosed ORDER BY
				' [fldSalesShiftOpenDate] DESC". As in the single-argument overload, strOrderBy
				' goes in as text.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using cmdCommand As New SqlCommand(strSQL, scConnection)
						cmdCommand.CommandTimeout = 60
						cmdCommand.Parameters.AddRange(aspParams)
						Using daAdapter As New SqlDataAdapter(cmdCommand)
							dtReturn = New clsDtSalesShift
							daAdapter.Fill(dtReturn)
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.GetDataTable: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
			End Try
			Return dtReturn
		End Using
	End Function


	''' <summary>
	''' Returns DataTable containing table ""SalesShift"" table data using provided SqlParameter where clause arguments.
	''' </summary>
	''' <param name="aspParams">Array of SqlParameter arguments for SELECT statement WHERE clause.</param>
	''' <returns>DataTable containing table 'SalesShift' data from records matching WHERE clause arguments.</returns>
	Friend Shared Function GetDataTableLike(ParamArray aspParams As SqlParameter()) As clsDtSalesShift
		Using objTrace As New TraceObject()
			Dim dtReturn As clsDtSalesShift
			Try
				Dim strSQL As String
				Dim asColumns As New List(Of String)

				strSQL = "SELECT [fldSalesShiftID], [fldSalesShiftOpenDate], [fldSalesShiftCloseDate], [fldSalesShiftClosed], [fldSalesShiftComputerName], [fldSalesShiftNote], [fldSalesShiftExported] FROM [SalesShift]"
				For Each spThis As SqlParameter In aspParams
					If Not spThis.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spThis.ParameterName)
					' Uses the same rule as GetDataRowLike. For example, @fldSalesShiftNote =
					' "%cash%" together with @fldSalesShiftClosed = True returns closed shifts
					' whose note contains "cash".
					If TypeOf spThis.Value Is String Then
						asColumns.Add("[" & spThis.ParameterName.Trim("@"c) & "] LIKE " & spThis.ParameterName)
					Else
						asColumns.Add("[" & spThis.ParameterName.Trim("@"c) & "] = " & spThis.ParameterName)
					End If
				Next
				If asColumns.Count > 0 Then strSQL &= " WHERE " & Join(asColumns.ToArray, " AND ")

				Using scConnection As New SqlConnection(g_strConnectionString)
					scConnection.Open()
					Using cmdCommand As New SqlCommand(strSQL, scConnection)
						cmdCommand.CommandTimeout = 60
						cmdCommand.Parameters.AddRange(aspParams)
						Using daAdapter As New SqlDataAdapter(cmdCommand)
							dtReturn = New clsDtSalesShift
							' Every match is returned, with no ORDER BY, so row order is left to
							' the server.
							daAdapter.Fill(dtReturn)
						End Using
					End Using
					scConnection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				objTrace.Exception(ex)
				Throw
			Catch ex As Exception
				objTrace.Exception(ex)
				Throw New ApplicationException("clsDbSalesShift.GetDataTable: Error retrieving data from table ""SalesShift"": " & ex.Message, ex)
			End Try
			Return dtReturn
		End Using
	End Function

End Class

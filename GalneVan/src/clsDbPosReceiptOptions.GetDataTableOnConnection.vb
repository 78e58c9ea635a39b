' Reads rows of the PosReceiptOptions table into the typed row, table and data set classes, always
' selecting the same four columns over a connection the caller supplies. Every query method
' follows one path: build the SELECT text, add a WHERE clause built from parameter names or fixed
' keys where the overload takes them, add an ORDER BY produced by CheckedOrderBy for the sorting
' overloads, run it with a 60-second timeout through SqlDataAdapter.Fill, and return the filled
' object. The overloads that take a parameter array turn each SqlParameter name into the column it
' filters, so the caller's parameter names must match column names. Every method logs failures
' through its TraceObject, rethrows a thread abort unchanged and wraps any other error, including
' the argument checks, in an ApplicationException naming the table.
Option Explicit On
Option Strict On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosReceiptOptions
#Region "Select"

	''' <summary>
	''' Returns the first row matching every supplied parameter, or Nothing when no row matches;
	''' with no parameters the whole table is read and its first row returned. No ORDER BY is sent,
	''' so when several rows match, which one comes first is up to the server.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ParamArray aspParams As SqlParameter()) As clsDrPosReceiptOptions

		Using Trace As TraceObject = New TraceObject
			Dim drRow As clsDrPosReceiptOptions = Nothing

			Try
				Dim strSql As String
				Dim aWhere As New List(Of String)

				'Build base select statement with field list
				strSql = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions]"

				'Build any where criteria
				For Each oParam As SqlParameter In aspParams
					' The name is checked before it becomes SQL text; this exception is thrown
					' inside the Try, so the caller receives it wrapped in the outer
					' ApplicationException.
					If oParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					' The column name comes from the parameter name: "@ReceiptName" gives
					' "[ReceiptName] = @ReceiptName". Trim removes '@' from both ends, and the
					' value itself is never placed in the text, only bound through the parameter.
					aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
				Next

				'Append where clause
				If aWhere.Count > 0 Then
					' Conditions are joined with AND: parameters @ReceiptName and
					' @ReceiptOptionName give WHERE [ReceiptName] = @ReceiptName AND
					' [ReceiptOptionName] = @ReceiptOptionName.
					strSql = strSql & " WHERE " & Join(aWhere.ToArray, " AND ")
				End If

				'Fetch dt and return
				Using scCommand As New SqlCommand(strSql, scConnection)
					' The 60-second limit covers running the query; opening the connection is
					' governed by the connection's own timeout.
					scCommand.CommandTimeout = 60
					' The caller's own SqlParameter objects are attached here, so their names must
					' match the placeholders written into the WHERE text above.
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Using dtTable As New clsDtPosReceiptOptions
							' Fill opens the connection itself if it is closed and closes it again
							' afterwards; an already open connection is left open.
							sdaAdapter.Fill(dtTable)
							If dtTable.Rows.Count > 0 Then
								' The cast relies on the typed table creating its rows as
								' clsDrPosReceiptOptions.
								drRow = DirectCast(dtTable.Rows(0), clsDrPosReceiptOptions)
							End If
						End Using
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				' A thread abort is logged and rethrown as it is rather than wrapped, so it keeps
				' its type for the code above.
				Trace.Exception(ex)

				'Do nothing, thread abort
				Throw
			Catch ex As Exception
				Trace.Exception(ex)

				' Any other failure, such as a bad parameter name or a SQL error, is wrapped with
				' the table name and the original message, and the original is kept as the inner
				' exception.
				Throw New ApplicationException("clsDbPosReceiptOptions.GetDataRow: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
			End Try

			' Reached only when no exception was thrown; Nothing here means the query ran and
			' matched no row.
			Return drRow
		End Using

	End Function

	''' <summary>
	''' Works like GetDataRow, but each parameter whose value is a String is matched with LIKE, so
	''' the caller puts any % or _ wildcards in the value; a string with no wildcards behaves like
	''' an equality test. Other value types, and a Nothing value, use =.
	''' </summary>
	Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ParamArray aspParams As SqlParameter()) As clsDrPosReceiptOptions

		Using Trace As TraceObject = New TraceObject
			Dim drRow As clsDrPosReceiptOptions = Nothing

			Try
				Dim strSql As String
				Dim aWhere As New List(Of String)

				'Build base select statement with field list
				strSql = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions]"

				'Build any where criteria
				For Each oParam As SqlParameter In aspParams
					If oParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					' Only the value's runtime type picks the operator: "Rec%" as a String gives
					' "[ReceiptName] LIKE @ReceiptName", while an Integer 3 for
					' @ReceiptOptionSortOrder gives "[ReceiptOptionSortOrder] =
					' @ReceiptOptionSortOrder".
					If TypeOf oParam.Value Is String Then
						aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] LIKE " & oParam.ParameterName)
					Else
						aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
					End If
				Next

				'Append where clause
				If aWhere.Count > 0 Then
					strSql = strSql & " WHERE " & Join(aWhere.ToArray, " AND ")
				End If

				'Fetch dt and return
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Using dtTable As New clsDtPosReceiptOptions
							sdaAdapter.Fill(dtTable)
							If dtTable.Rows.Count > 0 Then
								drRow = DirectCast(dtTable.Rows(0), clsDrPosReceiptOptions)
							End If
						End Using
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				Trace.Exception(ex)

				'Do nothing, thread abort
				Throw
			Catch ex As Exception
				Trace.Exception(ex)

				Throw New ApplicationException("clsDbPosReceiptOptions.GetDataRow: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
			End Try

			Return drRow
		End Using

	End Function

	''' <summary>
	''' Looks up one option by receipt name and option name using fixed placeholders, so the
	''' parameter-name rules do not apply; returns Nothing when no row has both values. The
	''' comparison uses =, so a row whose key column is NULL never matches.
	''' </summary>
	Friend Shared Function GetDataRow( _
		ByVal scConnection As SqlConnection, _
		ByVal strReceiptName As String, _
		ByVal strReceiptOptionName As String) As clsDrPosReceiptOptions

		Using Trace As TraceObject = New TraceObject
			Dim drRow As clsDrPosReceiptOptions = Nothing

			Try
				Dim strSql As String

				'Build SQL statement
				strSql = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions] " & _
					"WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName"

				'Fetch dt and return
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					' AddWithValue infers the SQL type from the .NET String value.
					scCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)
					scCommand.Parameters.AddWithValue("@ReceiptOptionName", strReceiptOptionName)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						Using dtTable As New clsDtPosReceiptOptions
							sdaAdapter.Fill(dtTable)
							If dtTable.Rows.Count > 0 Then
								drRow = DirectCast(dtTable.Rows(0), clsDrPosReceiptOptions)
							End If
						End Using
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				Trace.Exception(ex)

				'Do nothing, thread abort
				Throw
			Catch ex As Exception
				Trace.Exception(ex)

				Throw New ApplicationException("clsDbPosReceiptOptions.GetDataRow: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
			End Try

			Return drRow
		End Using

	End Function

	''' <summary>
	''' Returns every row of the table, unfiltered and in no set order; an empty table gives an
	''' empty typed table, not Nothing.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtPosReceiptOptions

		Using Trace As TraceObject = New TraceObject
			Dim dtTable As clsDtPosReceiptOptions

			Try
				Dim strSql As String

				'Build SQL statement
				strSql = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions]"

				'Fetch dt and return
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						' The table is created here and is not disposed, because it is handed back
						' to the caller.
						dtTable = New clsDtPosReceiptOptions
						sdaAdapter.Fill(dtTable)
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				Trace.Exception(ex)

				'Do nothing, thread abort
				Throw
			Catch ex As Exception
				Trace.Exception(ex)

				Throw New ApplicationException("clsDbPosReceiptOptions.GetDataTable: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
			End Try

			' Reached only after Fill succeeded; every failure path ends in a throw, so a failed
			' query never returns a table.
			Return dtTable
		End Using

	End Function

	''' <summary>
	''' Returns every row sorted by strOrderBy, which must pass CheckedOrderBy; an empty or Nothing
	''' sort expression fails instead of falling back to no order.
	''' </summary>
	Friend Shared Function GetDataTableSort( _
		ByVal strOrderBy As String, _
		ByVal scConnection As SqlConnection) As clsDtPosReceiptOptions

		Using Trace As TraceObject = New TraceObject
			Dim dtTable As clsDtPosReceiptOptions = Nothing

			Try
				Dim strSql As String

				'Build SQL statement
				strSql = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions] ORDER BY " & CheckedOrderBy(strOrderBy)

				'Fetch dt and return
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						dtTable = New clsDtPosReceiptOptions
						sdaAdapter.Fill(dtTable)
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				Trace.Exception(ex)

				'Do nothing, thread abort
				Throw
			Catch ex As Exception
				Trace.Exception(ex)

				Throw New ApplicationException("clsDbPosReceiptOptions.GetDataTable: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
			End Try

			Return dtTable
		End Using

	End Function

	''' <summary>
	''' Returns all rows equal to every supplied parameter, using the same name-to-column rule as
	''' GetDataRow; an empty parameter list returns the whole table.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ParamArray aspParams As SqlParameter()) As clsDtPosReceiptOptions

		Using Trace As TraceObject = New TraceObject
			Dim dtTable As clsDtPosReceiptOptions

			Try
				Dim strSql As String
				Dim aWhere As New List(Of String)

				'Build base select statement with field list
				strSql = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions]"

				'Build any where criteria
				For Each oParam As SqlParameter In aspParams
					If oParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
				Next

				'Append where clause
				If aWhere.Count > 0 Then
					strSql = strSql & " WHERE " & Join(aWhere.ToArray, " AND ")
				End If

				'Fetch dt and return
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						dtTable = New clsDtPosReceiptOptions
						sdaAdapter.Fill(dtTable)
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				Trace.Exception(ex)

				'Do nothing, thread abort
				Throw
			Catch ex As Exception
				Trace.Exception(ex)

				Throw New ApplicationException("clsDbPosReceiptOptions.GetDataTable: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
			End Try

			Return dtTable
		End Using

	End Function

	''' <summary>
	''' Filters like the parameter overload of GetDataTable, then sorts; the ORDER BY is added after
	''' the WHERE clause, the only order SQL accepts.
	''' </summary>
	Friend Shared Function GetDataTableSort( _
		ByVal strOrderBy As String, _
		ByVal scConnection As SqlConnection, _
	   ParamArray aspParams As SqlParameter()) As clsDtPosReceiptOptions

		Using Trace As TraceObject = New TraceObject
			Dim dtTable As clsDtPosReceiptOptions

			Try
				Dim strSql As String
				Dim aWhere As New List(Of String)

				'Build base select statement with field list
				strSql = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions]"

				'Build any where criteria
				For Each oParam As SqlParameter In aspParams
					If oParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
				Next

				'Append where clause
				If aWhere.Count > 0 Then
					strSql = strSql & " WHERE " & Join(aWhere.ToArray, " AND ")
				End If

				'Append sort
				strSql = strSql & " ORDER BY " & CheckedOrderBy(strOrderBy)

				'Fetch dt and return
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						dtTable = New clsDtPosReceiptOptions
						sdaAdapter.Fill(dtTable)
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				Trace.Exception(ex)

				'Do nothing, thread abort
				Throw
			Catch ex As Exception
				Trace.Exception(ex)

				Throw New ApplicationException("clsDbPosReceiptOptions.GetDataTable: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
			End Try

			Return dtTable
		End Using

	End Function

	''' <summary>
	''' Returns all matching rows, using LIKE for String values and = for the rest, as
	''' GetDataRowLike does.
	''' </summary>
	Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ParamArray aspParams As SqlParameter()) As clsDtPosReceiptOptions

		Using Trace As TraceObject = New TraceObject
			Dim dtTable As clsDtPosReceiptOptions

			Try
				Dim strSql As String
				Dim aWhere As New List(Of String)

				'Build base select statement with field list
				strSql = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions]"

				'Build any where criteria
				For Each oParam As SqlParameter In aspParams
					If oParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					' A String value of "%" alone makes LIKE match every non-NULL value of that
					' column, so the condition then filters only NULLs out.
					If TypeOf oParam.Value Is String Then
						aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] LIKE " & oParam.ParameterName)
					Else
						aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
					End If
				Next

				'Append where clause
				If aWhere.Count > 0 Then
					strSql = strSql & " WHERE " & Join(aWhere.ToArray, " AND ")
				End If

				'Fetch dt and return
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						dtTable = New clsDtPosReceiptOptions
						sdaAdapter.Fill(dtTable)
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				Trace.Exception(ex)

				'Do nothing, thread abort
				Throw
			Catch ex As Exception
				Trace.Exception(ex)

				Throw New ApplicationException("clsDbPosReceiptOptions.GetDataTable: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
			End Try

			Return dtTable
		End Using

	End Function

	''' <summary>
	''' Combines the LIKE filtering of GetDataTableLike with the checked sort of GetDataTableSort;
	''' the sort text is checked even when no parameters are given.
	''' </summary>
	Friend Shared Function GetDataTableLikeSort( _
		ByVal strOrderBy As String, _
		ByVal scConnection As SqlConnection, _
		ParamArray aspParams As SqlParameter()) As clsDtPosReceiptOptions

		Using Trace As TraceObject = New TraceObject
			Dim dtTable As clsDtPosReceiptOptions

			Try
				Dim strSql As String
				Dim aWhere As New List(Of String)

				'Build base select statement with field list
				strSql = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions]"

				'Build any where criteria
				For Each oParam As SqlParameter In aspParams
					If oParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					If TypeOf oParam.Value Is String Then
						aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] LIKE " & oParam.ParameterName)
					Else
						aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
					End If
				Next

				'Append where clause
				If aWhere.Count > 0 Then
					strSql = strSql & " WHERE " & Join(aWhere.ToArray, " AND ")
				End If

				'Append sort
				strSql = strSql & " ORDER BY " & CheckedOrderBy(strOrderBy)

				'Fetch dt and return
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						dtTable = New clsDtPosReceiptOptions
						sdaAdapter.Fill(dtTable)
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				Trace.Exception(ex)

				'Do nothing, thread abort
				Throw
			Catch ex As Exception
				Trace.Exception(ex)

				Throw New ApplicationException("clsDbPosReceiptOptions.GetDataTable: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
			End Try

			Return dtTable
		End Using

	End Function

	''' <summary>
	''' Uses the same two-key filter as the fixed-key GetDataRow but returns a table, so every
	''' matching row comes back, not just the first.
	''' </summary>
	Friend Shared Function GetDataTable( _
		ByVal scConnection As SqlConnection, _
		ByVal strReceiptName As String, _
		ByVal strReceiptOptionName As String) As clsDtPosReceiptOptions

		Using Trace As TraceObject = New TraceObject
			Dim dtTable As clsDtPosReceiptOptions

			Try
				Dim strSql As String

				'Build SQL statement
				strSql = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions] " & _
					"WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName"

				'Fetch dt and return
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)
					scCommand.Parameters.AddWithValue("@ReceiptOptionName", strReceiptOptionName)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						dtTable = New clsDtPosReceiptOptions
						sdaAdapter.Fill(dtTable)
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				Trace.Exception(ex)

				'Do nothing, thread abort
				Throw
			Catch ex As Exception
				Trace.Exception(ex)

				Throw New ApplicationException("clsDbPosReceiptOptions.GetDataTable: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
			End Try

			Return dtTable
		End Using

	End Function

	''' <summary>
	''' Fixed-key lookup with a checked ORDER BY added after the WHERE clause.
	''' </summary>
	Friend Shared Function GetDataTableSort( _
		ByVal strOrderBy As String, _
		ByVal scConnection As SqlConnection, _
		ByVal strReceiptName As String, _
		ByVal strReceiptOptionName As String) As clsDtPosReceiptOptions

		Using Trace As TraceObject = New TraceObject
			Dim dtTable As clsDtPosReceiptOptions

			Try
				Dim strSql As String

				'Build SQL statement
				strSql = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions] " & _
					"WHERE [ReceiptName] = @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName ORDER BY " & CheckedOrderBy(strOrderBy)

				'Fetch dt and return
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)
					scCommand.Parameters.AddWithValue("@ReceiptOptionName", strReceiptOptionName)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						dtTable = New clsDtPosReceiptOptions
						sdaAdapter.Fill(dtTable)
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				Trace.Exception(ex)

				'Do nothing, thread abort
				Throw
			Catch ex As Exception
				Trace.Exception(ex)

				Throw New ApplicationException("clsDbPosReceiptOptions.GetDataTable: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
			End Try

			Return dtTable
		End Using

	End Function

	''' <summary>
	''' Fills the typed data set with every row of the table, unfiltered and unsorted.
	''' </summary>
	Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsPosReceiptOptions

		Using Trace As TraceObject = New TraceObject
			Dim dsDataSet As clsDsPosReceiptOptions

			Try
				Dim strSql As String

				'Build SQL statement
				strSql = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions]"

				'Fetch dt and return
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						dsDataSet = New clsDsPosReceiptOptions
						' Fill writes into the data set table named "PosReceiptOptions", using
						' that table if the typed set already holds one and creating it otherwise.
						sdaAdapter.Fill(dsDataSet, "PosReceiptOptions")
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				Trace.Exception(ex)

				'Do nothing, thread abort
				Throw
			Catch ex As Exception
				Trace.Exception(ex)

				Throw New ApplicationException("clsDbPosReceiptOptions.GetDataSet: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
			End Try

			Return dsDataSet
		End Using

	End Function

	''' <summary>
	''' Sorted form of GetDataSet; CheckedOrderBy runs while the SQL text is built, so a bad sort
	''' fails before any query is sent.
	''' </summary>
	Friend Shared Function GetDataSetSort( _
		ByVal strOrderBy As String, _
		ByVal scConnection As SqlConnection) As clsDsPosReceiptOptions

		Using Trace As TraceObject = New TraceObject
			Dim dsDataSet As clsDsPosReceiptOptions

			Try
				Dim strSql As String

				'Build SQL statement
				strSql = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions] ORDER BY " & CheckedOrderBy(strOrderBy)

				'Fetch dt and return
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						dsDataSet = New clsDsPosReceiptOptions
						sdaAdapter.Fill(dsDataSet, "PosReceiptOptions")
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				Trace.Exception(ex)

				'Do nothing, thread abort
				Throw
			Catch ex As Exception
				Trace.Exception(ex)

				Throw New ApplicationException("clsDbPosReceiptOptions.GetDataSet: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
			End Try

			Return dsDataSet
		End Using

	End Function

	''' <summary>
	''' Filtered form of GetDataSet, using the equality rule of the parameter overload of
	''' GetDataTable; no parameters means every row.
	''' </summary>
	Friend Shared Function GetDataSet( _
		ByVal scConnection As SqlConnection, _
		ParamArray aspParams As SqlParameter()) As clsDsPosReceiptOptions

		Using Trace As TraceObject = New TraceObject
			Dim dsDataSet As clsDsPosReceiptOptions

			Try
				Dim strSql As String
				Dim aWhere As New List(Of String)

				'Build base select statement with field list
				strSql = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] FROM [PosReceiptOptions]"

				'Build any where criteria
				For Each oParam As SqlParameter In aspParams
					If oParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					aWhere.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
				Next

				'Append where clause
				If aWhere.Count > 0 Then
					strSql = strSql & " WHERE " & Join(aWhere.ToArray, " AND ")
				End If

				'Fetch dt and return
				Using scCommand As New SqlCommand(strSql, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlDataAdapter(scCommand)
						dsDataSet = New clsDsPosReceiptOptions
						sdaAdapter.Fill(dsDataSet, "PosReceiptOptions")
					End Using
				End Using
			Catch ex As System.Threading.ThreadAbortException
				Trace.Exception(ex)

				'Do nothing, thread abort
				Throw
			Catch ex As Exception
				Trace.Exception(ex)

				Throw New ApplicationException("clsDbPosReceiptOptions.GetDataSet: Error retrieving data from table ""PosReceiptOptions"": " & ex.Message, ex)
			End Try

			Return dsDataSet
		End Using

	End Function

	'Only known columns with an optional ASC/DESC may be used for sorting
	Private Shared Function CheckedOrderBy(ByVal strOrderBy As String) As String

		' Column names in ORDER BY cannot be bound as parameters, so the caller's sort text is
		' rebuilt from checked pieces; the allowed names are the four selected columns.
		Dim aAllowed As String() = {"ReceiptName", "ReceiptOptionName", "ReceiptOptionSortOrder", "ReceiptOptionValue"}
		Dim aItems As New List(Of String)

		' A Nothing sort becomes an empty string, which splits into one empty item and is rejected
		' below; a trailing comma, as in "ReceiptName,", also yields an empty item and fails.
		For Each strItem As String In If(strOrderBy, "").Split(","c)
			' Only spaces separate a column from its direction, and repeated spaces are dropped; a
			' tab is not a separator, so a tab-separated item stays one word and fails the column
			' check.
			Dim aWords As String() = strItem.Trim().Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
			' Each item must be a column alone or a column plus one direction word; an item of
			' three words, such as "ReceiptName DESC X", is rejected.
			If aWords.Length < 1 OrElse aWords.Length > 2 Then
				Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
			End If

			' Brackets added by the caller are stripped, so "[ReceiptName]" and "ReceiptName" are
			' treated alike; the column is bracketed again below.
			Dim strColumn As String = aWords(0).TrimStart("["c).TrimEnd("]"c)
			' Matching ignores case and the caller's spelling is kept, so "receiptname" passes and
			' is sent as "[receiptname]".
			If Not aAllowed.Contains(strColumn, StringComparer.OrdinalIgnoreCase) Then
				Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
			End If

			Dim strItemSql As String = "[" & strColumn & "]"
			If aWords.Length = 2 Then
				' The direction is turned into upper case, so "desc" becomes "DESC"; any other
				' second word rejects the whole expression.
				If aWords(1).Equals("ASC", StringComparison.OrdinalIgnoreCase) OrElse aWords(1).Equals("DESC", StringComparison.OrdinalIgnoreCase) Then
					strItemSql = strItemSql & " " & aWords(1).ToUpperInvariant()
				Else
					Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
				End If
			End If

			aItems.Add(strItemSql)
		Next

		' Items are joined again with commas: " receiptname desc, [ReceiptOptionSortOrder]"
		' becomes "[receiptname] DESC, [ReceiptOptionSortOrder]".
		Return Join(aItems.ToArray, ", ")

	End Function

#End Region

End Class

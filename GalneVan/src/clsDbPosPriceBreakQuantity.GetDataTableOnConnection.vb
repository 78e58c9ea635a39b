' Reads rows of the PosPriceBreakQuantity table into a typed dataset, typed table or single typed
' row, with every query selecting the same five columns. Filters come from caller SqlParameters
' whose names, minus the '@', are taken as column names and joined with AND; the Like variants
' compare String values with LIKE and all other values with =. Sort variants add an ORDER BY from
' the caller once CheckOrderBy has checked it against g_strOrderByListPattern. GetRecordLike opens
' its own connection from g_strConnectionString, while every other query runs on the connection
' passed in. Each query hands failures to a modPerformance.TraceObject and rethrows them as
' ApplicationException, except thread aborts, which are rethrown unchanged.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosPriceBreakQuantity

	Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosPriceBreakQuantity
		' The trace object spans the whole call, so it is still open when an exception is handed
		' to it in the catch blocks.
		Using TraceObject As New modPerformance.TraceObject
			Dim dsRecords As clsDsPosPriceBreakQuantity

			Try
				Dim strSQL As String
				' Holds one condition per parameter, in the order the parameters were passed.
				Dim aWhere As New List(Of String)

				strSQL = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"
				' Create WHERE clause LIKE
				For Each spParam As SqlParameter In aspParams
					' The name check runs inside the Try, so this exception is caught below and
					' wrapped a second time, its text following the "Error retrieving data"
					' prefix.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' A Value of Nothing is not a String, so such a parameter falls to the =
					' branch.
					If TypeOf (spParam.Value) Is String Then
						' Trim strips '@' from both ends of the name, so "@BreakQuantity" yields
						' the column [BreakQuantity]; only the name goes into the SQL text, while
						' the value travels as a parameter.
						aWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				' With no parameters the loop adds nothing and the query stays unfiltered.
				If aWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aWhere.ToArray, " AND ")
				End If

				' Get the record
				Using Connection As New SqlConnection(g_strConnectionString)
					' This connection belongs to this method alone; the Using block disposes it on
					' every path, including when Fill throws.
					Connection.Open()
					Using Command As New SqlCommand(strSQL, Connection)
						' Sixty seconds, the same limit every query in this class uses.
						Command.CommandTimeout = 60
						' The caller's own SqlParameter objects are attached; ADO.NET refuses an
						' instance that another command's collection already holds.
						Command.Parameters.AddRange(aspParams)
						Using DataAdapter As New SqlDataAdapter(Command)
							dsRecords = New clsDsPosPriceBreakQuantity
							' Rows go into the dataset table named PosPriceBreakQuantity, which
							' Fill creates if the dataset has no table by that name.
							DataAdapter.Fill(dsRecords, "PosPriceBreakQuantity")
						End Using
					End Using
					' Closes on the normal path; End Using still disposes the connection
					' afterwards.
					Connection.Close()
				End Using
			Catch ex As Threading.ThreadAbortException
				' A thread abort is logged and rethrown as is, so it is not wrapped like the data
				' errors below.
				TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				TraceObject.Exception(ex)
				' The original exception is kept as the inner exception and its message is
				' appended to the new one.
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetRecord: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try

			' dsRecords is assigned only inside the Try, and any failure there throws, so this
			' line is reached only after a successful Fill.
			Return dsRecords
		End Using
	End Function

	''' <summary>
	''' Returns the first row of the unfiltered select, or Nothing when the table is empty; with no
	''' ORDER BY, which row comes first is up to the server. Fill opens the connection if it is
	''' closed and closes it again afterwards, and it leaves an already open connection open.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrPosPriceBreakQuantity
		Using TraceObject As New modPerformance.TraceObject
			' Starts as Nothing so that an empty result returns Nothing rather than throwing.
			Dim drDataRow As clsDrPosPriceBreakQuantity = Nothing
			Try
				Dim strSQL As String
				strSQL = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						' The table is created per call and disposed when this block ends, after
						' its first row has been taken.
						Using dtDataTable As New clsDtPosPriceBreakQuantity
							sdaDataAdapter.Fill(dtDataTable)
							' The cast relies on the typed table producing rows of type
							' clsDrPosPriceBreakQuantity.
							If dtDataTable.Rows.Count > 0 Then drDataRow = CType(dtDataTable.Rows(0), clsDrPosPriceBreakQuantity)
						End Using
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataRow: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try

			Return drDataRow
		End Using
	End Function

	''' <summary>
	''' Equality-only version: String values are compared with =, unlike GetDataRowLike. Returns the
	''' first matching row or Nothing; when several rows match, which comes first is not fixed,
	''' because no ORDER BY is added.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosPriceBreakQuantity
		Using TraceObject As New modPerformance.TraceObject
			Dim drDataRow As clsDrPosPriceBreakQuantity = Nothing
			Try
				Dim strSQL As String
				Dim aWhere As New List(Of String)

				strSQL = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"
				' Create WHERE clause
				For Each spParam As SqlParameter In aspParams
					' As in GetRecordLike, a bad name is wrapped twice by the catch below.
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' Passing @PriceBreakID and @Active gives "WHERE [PriceBreakID] =
					' @PriceBreakID AND [Active] = @Active".
					aWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If aWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aWhere.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					' The command runs on the caller's connection, and the parameters belong to
					' this command from here on.
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						Using dtDataTable As New clsDtPosPriceBreakQuantity
							sdaDataAdapter.Fill(dtDataTable)
							' Any rows after the first are dropped with the table.
							If dtDataTable.Rows.Count > 0 Then drDataRow = CType(dtDataTable.Rows(0), clsDrPosPriceBreakQuantity)
						End Using
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataRow: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try

			Return drDataRow
		End Using
	End Function

	''' <summary>
	''' Same as the parameter overload of GetDataRow, except that String values are matched with
	''' LIKE, so a value such as "%5%" can match several rows, of which only the first is returned.
	''' </summary>
	Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosPriceBreakQuantity
		Using TraceObject As New modPerformance.TraceObject
			Dim drDataRow As clsDrPosPriceBreakQuantity = Nothing
			Try
				Dim strSQL As String
				Dim aWhere As New List(Of String)

				strSQL = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"
				' Create WHERE clause with LIKE
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' The choice is made per parameter, so LIKE and = conditions can be mixed in
					' one WHERE clause.
					If TypeOf (spParam.Value) Is String Then
						aWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If aWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aWhere.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						Using dtDataTable As New clsDtPosPriceBreakQuantity
							sdaDataAdapter.Fill(dtDataTable)
							' Nothing is returned when no row matches the patterns.
							If dtDataTable.Rows.Count > 0 Then drDataRow = CType(dtDataTable.Rows(0), clsDrPosPriceBreakQuantity)
						End Using
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataRow: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try

			Return drDataRow
		End Using
	End Function

	''' <summary>
	''' Looks up one row by its PriceBreakQuantityID, returning Nothing when no row has that key.
	''' </summary>
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal guidPriceBreakQuantityID As Guid) As clsDrPosPriceBreakQuantity
		Using TraceObject As New modPerformance.TraceObject
			Dim drDataRow As clsDrPosPriceBreakQuantity = Nothing
			Try
				Dim strSQL As String
				strSQL = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity] WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID"

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					' AddWithValue takes the SQL type from the Guid value, so the key is sent as a
					' uniqueidentifier parameter, not as text.
					scCommand.Parameters.AddWithValue("@PriceBreakQuantityID", guidPriceBreakQuantityID)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						Using dtDataTable As New clsDtPosPriceBreakQuantity
							sdaDataAdapter.Fill(dtDataTable)
							If dtDataTable.Rows.Count > 0 Then drDataRow = CType(dtDataTable.Rows(0), clsDrPosPriceBreakQuantity)
						End Using
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataRow: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try

			Return drDataRow
		End Using
	End Function

	''' <summary>
	''' Returns the whole table, unfiltered and in no set order; an empty table is returned when
	''' there are no rows, never Nothing.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtPosPriceBreakQuantity
		Using TraceObject As New modPerformance.TraceObject
			Dim dtDataTable As clsDtPosPriceBreakQuantity
			Try
				Dim strSQL As String
				strSQL = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						' A fresh table is created for each call, so the caller owns the result.
						dtDataTable = New clsDtPosPriceBreakQuantity
						sdaDataAdapter.Fill(dtDataTable)
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataTable: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try

			Return dtDataTable
		End Using
	End Function

	''' <summary>
	''' Whole table, sorted by the caller's clause. CheckOrderBy runs while the SQL is being built
	''' inside the Try, so a rejected clause reaches the caller as an ApplicationException wrapping
	''' its ArgumentException.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtPosPriceBreakQuantity
		Using TraceObject As New modPerformance.TraceObject
			Dim dtDataTable As clsDtPosPriceBreakQuantity
			Try
				Dim strSQL As String

				' An empty strOrderBy still yields valid SQL, because CheckOrderBy substitutes
				' "(SELECT NULL)".
				strSQL = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity] ORDER BY " & CheckOrderBy(strOrderBy)

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						dtDataTable = New clsDtPosPriceBreakQuantity
						sdaDataAdapter.Fill(dtDataTable)
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataTable: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try

			Return dtDataTable
		End Using
	End Function

	''' <summary>
	''' Returns every row equal to all parameter values, joined with AND; it uses the same name
	''' rules as GetDataRow, but returns the whole table rather than its first row.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosPriceBreakQuantity
		Using TraceObject As New modPerformance.TraceObject
			Dim dtDataTable As clsDtPosPriceBreakQuantity
			Try
				Dim strSQL As String
				Dim aWhere As New List(Of String)

				strSQL = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"
				' Create WHERE clause
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' Only = is used here, so a String value is matched exactly and % is not
					' treated as a wildcard.
					aWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If aWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aWhere.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						dtDataTable = New clsDtPosPriceBreakQuantity
						sdaDataAdapter.Fill(dtDataTable)
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataTable: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try

			Return dtDataTable
		End Using
	End Function

	''' <summary>
	''' Equality filter plus sort; the ORDER BY is appended after the WHERE clause, as SQL requires.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosPriceBreakQuantity
		Using TraceObject As New modPerformance.TraceObject
			Dim dtDataTable As clsDtPosPriceBreakQuantity
			Try
				Dim strSQL As String
				Dim aWhere As New List(Of String)

				strSQL = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"
				' Create WHERE clause
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					aWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If aWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aWhere.ToArray, " AND ")
				End If
				' With no parameters this gives "... FROM [PosPriceBreakQuantity] ORDER BY "
				' followed by the checked clause.
				strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						dtDataTable = New clsDtPosPriceBreakQuantity
						sdaDataAdapter.Fill(dtDataTable)
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataTable: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try

			Return dtDataTable
		End Using
	End Function

	''' <summary>
	''' Table version of GetDataRowLike: every matching row is returned, String values are compared
	''' with LIKE and others with =.
	''' </summary>
	Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosPriceBreakQuantity
		Using TraceObject As New modPerformance.TraceObject
			Dim dtDataTable As clsDtPosPriceBreakQuantity
			Try
				Dim strSQL As String
				Dim aWhere As New List(Of String)

				strSQL = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"
				' Create WHERE clause with LIKE
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' A DBNull.Value is not a String, so it gets the = branch.
					If TypeOf (spParam.Value) Is String Then
						aWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If aWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aWhere.ToArray, " AND ")
				End If

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						dtDataTable = New clsDtPosPriceBreakQuantity
						sdaDataAdapter.Fill(dtDataTable)
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataTable: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try

			Return dtDataTable
		End Using
	End Function

	''' <summary>
	''' Combines the LIKE filter of GetDataTableLike with the checked ORDER BY, in that order.
	''' </summary>
	Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosPriceBreakQuantity
		Using TraceObject As New modPerformance.TraceObject
			Dim dtDataTable As clsDtPosPriceBreakQuantity
			Try
				Dim strSQL As String
				Dim aWhere As New List(Of String)

				strSQL = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity]"
				' Create WHERE clause with LIKE
				For Each spParam As SqlParameter In aspParams
					If Not spParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					If TypeOf (spParam.Value) Is String Then
						aWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If aWhere.Count > 0 Then
					strSQL &= " WHERE " & Join(aWhere.ToArray, " AND ")
				End If
				' The sort is added only after the WHERE clause has been completed.
				strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						dtDataTable = New clsDtPosPriceBreakQuantity
						sdaDataAdapter.Fill(dtDataTable)
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataTable: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try

			Return dtDataTable
		End Using
	End Function

	''' <summary>
	''' Returns the rows whose PriceBreakQuantityID equals the given Guid, as a table rather than a
	''' single row, so no match yields an empty table instead of Nothing.
	''' </summary>
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal guidPriceBreakQuantityID As Guid) As clsDtPosPriceBreakQuantity
		Using TraceObject As New modPerformance.TraceObject
			Dim dtDataTable As clsDtPosPriceBreakQuantity

			Try
				Dim strSQL As String
				strSQL = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity] WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID"

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					' Same parameter name as in the SQL text, with the type inferred from the
					' Guid.
					scCommand.Parameters.AddWithValue("@PriceBreakQuantityID", guidPriceBreakQuantityID)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						dtDataTable = New clsDtPosPriceBreakQuantity
						sdaDataAdapter.Fill(dtDataTable)
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataTable: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try

			Return dtDataTable
		End Using
	End Function

	''' <summary>
	''' Key lookup with the caller's sort applied to whatever rows match.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidPriceBreakQuantityID As Guid) As clsDtPosPriceBreakQuantity
		Using TraceObject As New modPerformance.TraceObject
			Dim dtDataTable As clsDtPosPriceBreakQuantity

			Try
				Dim strSQL As String
				' The checked clause is concatenated into the text, while the key itself stays a
				' parameter.
				strSQL = "SELECT [PriceBreakQuantityID], [PriceBreakID], [BreakQuantity], [PriceEachIncGst], [Active] FROM [PosPriceBreakQuantity] WHERE [PriceBreakQuantityID] = @PriceBreakQuantityID ORDER BY " & CheckOrderBy(strOrderBy)

				Using scCommand As New SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@PriceBreakQuantityID", guidPriceBreakQuantityID)
					Using sdaDataAdapter As New SqlDataAdapter(scCommand)
						dtDataTable = New clsDtPosPriceBreakQuantity
						sdaDataAdapter.Fill(dtDataTable)
					End Using
				End Using
			Catch ex As Threading.ThreadAbortException
				TraceObject.Exception(ex)
				Throw
			Catch ex As Exception
				TraceObject.Exception(ex)
				Throw New ApplicationException("clsDbPosPriceBreakQuantity.GetDataTable: Error retrieving data from table ""PosPriceBreakQuantity"": " & ex.Message, ex)
			End Try

			Return dtDataTable
		End Using
	End Function

	' Only column names, brackets, commas, dots and ASC/DESC may appear in an ORDER BY clause
	Private Shared Function CheckOrderBy(ByVal strOrderBy As String) As String
		' \w covers letters, digits and underscore, so "[BreakQuantity] DESC, PriceEachIncGst"
		' passes, while "Active = 1" fails on '='. Nothing or an empty string gives (SELECT NULL), a
		' sort in no set order.
		If String.IsNullOrEmpty(strOrderBy) Then Return "(SELECT NULL)"
		' Any non-empty text, even spaces only, must match g_strOrderByListPattern as a whole, or
		' it is rejected before any SQL is built.
		If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
			Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)
		End If
		' A clause that passes is returned unchanged and is then concatenated straight into the
		' query.
		Return strOrderBy
	End Function

End Class

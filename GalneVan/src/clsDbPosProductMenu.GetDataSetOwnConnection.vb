' Reads rows of the PosProductMenu table from SQL Server into the typed clsDtPosProductMenu table
' or clsDsPosProductMenu data set. Every function builds a SELECT of the same eighteen columns,
' opens its own connection from the shared g_strConnectionString and closes it before returning,
' so no connection or state is kept between calls. Rows are filtered by a bound GUID, or by
' SqlParameters whose names become column names in a WHERE clause. Some functions also append a
' caller-supplied ORDER BY, checked first against g_strOrderByListPattern. Each call runs inside a
' modPerformance.TraceObject, and any failure other than a thread abort comes back to the caller
' as an ApplicationException that wraps the cause.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions


Partial Public NotInheritable Class clsDbPosProductMenu


	' Read Methods
	Friend Shared Function GetDataTable(ByVal guidProductMenuGuid As System.Guid) As clsDtPosProductMenu
		' Returns the rows whose ProductMenuGuid equals the argument as a bare typed DataTable
		' rather than a DataSet. The TraceObject's Using block covers the whole body, including
		' the Return, so it is disposed on both the success and the failure path.
		Using clsPerformance As New modPerformance.TraceObject
			Dim dt As clsDtPosProductMenu
			Try
				' These eighteen columns appear in the same order in every query in this class. A
				' column added to or removed from the table must be changed in each copy.
				Dim strSQL As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], " & _
					"[ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], " & _
					"[ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], " & _
					"[ProductMenuOutlineSize], [ProductMenuBackgroundColor] " & _
					"FROM [PosProductMenu] " & _
					"WHERE [ProductMenuGuid] = @ProductMenuGuid"

				' Each call gets its own connection. The Using block disposes it even when Open,
				' Fill or the parameter setup throws.
				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()

					Using cmd As New SqlCommand(strSQL, cn)
						' SqlCommand measures CommandTimeout in seconds, so a query running longer
						' than a minute raises a SqlException, which the general Catch then wraps.
						cmd.CommandTimeout = 60
						' The GUID is sent as a typed parameter (AddWithValue infers
						' uniqueidentifier from a Guid) and never becomes part of the SQL text.
						cmd.Parameters.AddWithValue("@ProductMenuGuid", guidProductMenuGuid)

						Using da As New SqlDataAdapter(cmd)
							' The table is created just before Fill. When no row matches, the
							' caller gets an empty table, not Nothing.
							dt = New clsDtPosProductMenu
							da.Fill(dt)
						End Using
					End Using

					cn.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				' This clause must stay ahead of the general Catch so that a thread abort is not
				' wrapped in an ApplicationException. The bare Throw rethrows it with its original
				' stack trace.
				clsPerformance.Exception(exThread)
				Throw
			Catch ex As Exception
				clsPerformance.Exception(ex)
				' The original exception is kept as InnerException and its message is appended, so
				' a SQL error text reaches the caller's message.
				Throw New ApplicationException("clsDbPosProductMenu.GetDataTable: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
			End Try
			' Return is reached only when the Try block finished, because every Catch rethrows, so
			' dt has always been assigned by Fill here.
			Return dt
		End Using
	End Function


	''' <summary>
	''' Same query as GetDataTable, but ordered by the caller's column list. Passing Nothing or ""
	''' leaves the row order to the server.
	''' </summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal guidProductMenuGuid As System.Guid) As clsDtPosProductMenu
		Using clsPerformance As New modPerformance.TraceObject
			Dim dt As clsDtPosProductMenu
			Try
				' A null sort becomes an empty string and passes this check. Only word characters,
				' whitespace, square brackets, commas and dots get through, so "[ProductMenuPage],
				' [ProductMenuYPos] DESC" is accepted while quotes, semicolons, dashes and
				' parentheses are rejected.
				If Not Regex.IsMatch(If(strOrderBy, ""), g_strOrderByListPattern) Then
					' This throw is inside the Try, so the method's own general Catch wraps it.
					' The caller receives an ApplicationException whose InnerException is this
					' ArgumentException.
					Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
				End If

				' SQL Server needs an expression after ORDER BY, and a constant subquery satisfies
				' that without imposing any order. "" gives "ORDER BY (SELECT NULL)", while
				' "[ProductMenuPage]" gives "ORDER BY [ProductMenuPage]".
				Dim strSQL As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], " & _
					"[ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], " & _
					"[ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], " & _
					"[ProductMenuOutlineSize], [ProductMenuBackgroundColor] " & _
					"FROM [PosProductMenu] " & _
					"WHERE [ProductMenuGuid] = @ProductMenuGuid " & _
					"ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()

					Using cmd As New SqlCommand(strSQL, cn)
						cmd.CommandTimeout = 60
						cmd.Parameters.AddWithValue("@ProductMenuGuid", guidProductMenuGuid)

						Using da As New SqlDataAdapter(cmd)
							dt = New clsDtPosProductMenu
							da.Fill(dt)
						End Using
					End Using

					cn.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				clsPerformance.Exception(exThread)
				Throw
			Catch ex As Exception
				clsPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosProductMenu.GetDataTable: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
			End Try
			Return dt
		End Using
	End Function


	''' <summary>
	''' Loads every row of the table, with no filter and no order, into a new typed DataSet.
	''' </summary>
	Friend Shared Function GetDataSet() As clsDsPosProductMenu
		Using clsPerformance As New modPerformance.TraceObject
			Dim ds As clsDsPosProductMenu
			Try
				Dim strSQL As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], " & _
					"[ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], " & _
					"[ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], " & _
					"[ProductMenuOutlineSize], [ProductMenuBackgroundColor] " & _
					"FROM [PosProductMenu]"

				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()

					Using cmd As New SqlCommand(strSQL, cn)
						cmd.CommandTimeout = 60

						Using da As New SqlDataAdapter(cmd)
							ds = New clsDsPosProductMenu
							' Fill puts the rows into the DataSet table named "PosProductMenu" and
							' creates that table if the DataSet has none by that name.
							da.Fill(ds, "PosProductMenu")
						End Using
					End Using

					cn.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				clsPerformance.Exception(exThread)
				Throw
			Catch ex As Exception
				clsPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosProductMenu.GetDataSet: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
			End Try
			Return ds
		End Using
	End Function


	''' <summary>
	''' All rows, ordered by the caller's validated column list or in server order when the list is
	''' empty.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsPosProductMenu
		Using clsPerformance As New modPerformance.TraceObject
			Dim ds As clsDsPosProductMenu
			Try
				' The sort text is checked before any SQL is built or any connection is opened, so
				' a rejected expression costs no round trip.
				If Not Regex.IsMatch(If(strOrderBy, ""), g_strOrderByListPattern) Then
					Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
				End If

				' The validated sort text is concatenated into the SQL as it is, because ORDER BY
				' columns cannot be passed as parameters. The pattern check above is the only gate
				' on it.
				Dim strSQL As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], " & _
					"[ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], " & _
					"[ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], " & _
					"[ProductMenuOutlineSize], [ProductMenuBackgroundColor] " & _
					"FROM [PosProductMenu] " & _
					"ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()

					Using cmd As New SqlCommand(strSQL, cn)
						cmd.CommandTimeout = 60

						Using da As New SqlDataAdapter(cmd)
							ds = New clsDsPosProductMenu
							da.Fill(ds, "PosProductMenu")
						End Using
					End Using

					cn.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				clsPerformance.Exception(exThread)
				Throw
			Catch ex As Exception
				clsPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosProductMenu.GetDataSet: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
			End Try
			Return ds
		End Using
	End Function


	''' <summary>
	''' Builds an equality filter from the parameters themselves. Each parameter's name, without its
	''' "@", is taken as a column name, and its value is bound to that same name.
	''' </summary>
	Friend Shared Function GetDataSet(ParamArray aspParams() As SqlParameter) As clsDsPosProductMenu
		Using clsPerformance As New modPerformance.TraceObject
			Dim ds As clsDsPosProductMenu
			Try
				Dim lstWhereClauseParts As New List(Of String)

				Dim strSQL As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], " & _
					"[ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], " & _
					"[ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], " & _
					"[ProductMenuOutlineSize], [ProductMenuBackgroundColor] " & _
					"FROM [PosProductMenu]"

				' Each parameter adds one condition, and the conditions are later joined with AND,
				' so every condition must hold for a row to be returned.
				For Each oParam As SqlParameter In aspParams
					' A missing "@" raises an ApplicationException inside the Try. The general
					' Catch wraps it again, so the caller sees the "GetDataSet: Error retrieving
					' data" message with this text appended.
					If Not oParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					' Trim strips "@" from both ends of the name. "@ProductMenuPage" yields
					' "[ProductMenuPage] = @ProductMenuPage", and the bracketed name must match a
					' real column, or SQL Server rejects the query at Fill.
					lstWhereClauseParts.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
				Next

				' With no parameters there is no WHERE clause, and the result is every row, the
				' same as GetDataSet().
				If lstWhereClauseParts.Count > 0 Then
					strSQL = strSQL & " WHERE " & Join(lstWhereClauseParts.ToArray, " AND ")
				End If

				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()

					Using cmd As New SqlCommand(strSQL, cn)
						cmd.CommandTimeout = 60
						' The caller's own SqlParameter objects are attached here. A SqlParameter
						' that already belongs to another command's collection makes AddRange
						' throw, so each call needs new parameter objects.
						cmd.Parameters.AddRange(aspParams)

						Using da As New SqlDataAdapter(cmd)
							ds = New clsDsPosProductMenu
							da.Fill(ds, "PosProductMenu")
						End Using
					End Using

					cn.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				clsPerformance.Exception(exThread)
				Throw
			Catch ex As Exception
				clsPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosProductMenu.GetDataSet: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
			End Try
			Return ds
		End Using
	End Function


	''' <summary>
	''' Combines the equality filter of GetDataSet(ParamArray) with a validated ORDER BY, which is
	''' appended after the WHERE clause.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsPosProductMenu
		Using clsPerformance As New modPerformance.TraceObject
			Dim ds As clsDsPosProductMenu
			Try
				Dim lstWhereClauseParts As New List(Of String)

				Dim strSQL As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], " & _
					"[ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], " & _
					"[ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], " & _
					"[ProductMenuOutlineSize], [ProductMenuBackgroundColor] " & _
					"FROM [PosProductMenu]"

				For Each oParam As SqlParameter In aspParams
					If Not oParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					lstWhereClauseParts.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
				Next

				If lstWhereClauseParts.Count > 0 Then
					strSQL = strSQL & " WHERE " & Join(lstWhereClauseParts.ToArray, " AND ")
				End If

				' Here the sort is checked only after the parameter loop. When both inputs are
				' bad, the parameter-name error is the one reported.
				If Not Regex.IsMatch(If(strOrderBy, ""), g_strOrderByListPattern) Then
					Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
				End If

				' The space before ORDER BY is needed because strSQL may end directly after the
				' table name or after the last WHERE condition.
				strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()

					Using cmd As New SqlCommand(strSQL, cn)
						cmd.CommandTimeout = 60
						cmd.Parameters.AddRange(aspParams)

						Using da As New SqlDataAdapter(cmd)
							ds = New clsDsPosProductMenu
							da.Fill(ds, "PosProductMenu")
						End Using
					End Using

					cn.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				clsPerformance.Exception(exThread)
				Throw
			Catch ex As Exception
				clsPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosProductMenu.GetDataSet: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
			End Try
			Return ds
		End Using
	End Function


	''' <summary>
	''' Like GetDataSet(ParamArray), but a parameter holding a String is matched with LIKE. The
	''' caller controls pattern matching by putting wildcards in the value.
	''' </summary>
	Friend Shared Function GetDataSetLike(ParamArray aspParams() As SqlParameter) As clsDsPosProductMenu
		Using clsPerformance As New modPerformance.TraceObject
			Dim ds As clsDsPosProductMenu
			Try
				Dim lstWhereClauseParts As New List(Of String)

				Dim strSQL As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], " & _
					"[ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], " & _
					"[ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], " & _
					"[ProductMenuOutlineSize], [ProductMenuBackgroundColor] " & _
					"FROM [PosProductMenu]"

				For Each oParam As SqlParameter In aspParams
					If Not oParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					' A value of "Cof%" for "@ProductMenuText" yields "[ProductMenuText] LIKE
					' @ProductMenuText" and matches any text starting with "Cof". A string without
					' wildcards matches only text equal to the value.
					If TypeOf oParam.Value Is String Then
						lstWhereClauseParts.Add("[" & oParam.ParameterName.Trim("@"c) & "] LIKE " & oParam.ParameterName)
					Else
						' Any other value, including Guid, numbers, Nothing and DBNull, uses "=".
						' Under SQL Server's default ANSI_NULLS setting, "=" against a NULL value
						' matches no rows.
						lstWhereClauseParts.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
					End If
				Next

				If lstWhereClauseParts.Count > 0 Then
					strSQL = strSQL & " WHERE " & Join(lstWhereClauseParts.ToArray, " AND ")
				End If

				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()

					Using cmd As New SqlCommand(strSQL, cn)
						cmd.CommandTimeout = 60
						cmd.Parameters.AddRange(aspParams)

						Using da As New SqlDataAdapter(cmd)
							ds = New clsDsPosProductMenu
							da.Fill(ds, "PosProductMenu")
						End Using
					End Using

					cn.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				clsPerformance.Exception(exThread)
				Throw
			Catch ex As Exception
				clsPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosProductMenu.GetDataSet: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
			End Try
			Return ds
		End Using
	End Function


	''' <summary>
	''' The LIKE filter of GetDataSetLike, followed by the validated ORDER BY.
	''' </summary>
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsPosProductMenu
		Using clsPerformance As New modPerformance.TraceObject
			Dim ds As clsDsPosProductMenu
			Try
				Dim lstWhereClauseParts As New List(Of String)

				Dim strSQL As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], " & _
					"[ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], " & _
					"[ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], " & _
					"[ProductMenuOutlineSize], [ProductMenuBackgroundColor] " & _
					"FROM [PosProductMenu]"

				For Each oParam As SqlParameter In aspParams
					If Not oParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					' The choice between LIKE and "=" depends on the runtime type of Value, not on
					' the parameter's SqlDbType.
					If TypeOf oParam.Value Is String Then
						lstWhereClauseParts.Add("[" & oParam.ParameterName.Trim("@"c) & "] LIKE " & oParam.ParameterName)
					Else
						lstWhereClauseParts.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
					End If
				Next

				If lstWhereClauseParts.Count > 0 Then
					strSQL = strSQL & " WHERE " & Join(lstWhereClauseParts.ToArray, " AND ")
				End If

				' The same sort check as GetDataSetSort is used here.
				If Not Regex.IsMatch(If(strOrderBy, ""), g_strOrderByListPattern) Then
					Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
				End If

				' With "@ProductMenuText" = "Tea%", "@ProductMenuPage" = 2 and sort
				' "[ProductMenuXPos]", the SQL ends "WHERE [ProductMenuText] LIKE @ProductMenuText
				' AND [ProductMenuPage] = @ProductMenuPage ORDER BY [ProductMenuXPos]".
				strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()

					Using cmd As New SqlCommand(strSQL, cn)
						cmd.CommandTimeout = 60
						' The parameters are bound only after the SQL text is complete, and their
						' names must match the placeholders generated in the loop above.
						cmd.Parameters.AddRange(aspParams)

						Using da As New SqlDataAdapter(cmd)
							ds = New clsDsPosProductMenu
							da.Fill(ds, "PosProductMenu")
						End Using
					End Using

					cn.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				clsPerformance.Exception(exThread)
				Throw
			Catch ex As Exception
				clsPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosProductMenu.GetDataSet: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
			End Try
			Return ds
		End Using
	End Function


	''' <summary>
	''' Runs the same GUID query as GetDataTable, but returns the rows inside a new typed DataSet
	''' under the table name "PosProductMenu".
	''' </summary>
	Friend Shared Function GetDataSet(ByVal guidProductMenuGuid As System.Guid) As clsDsPosProductMenu
		Using clsPerformance As New modPerformance.TraceObject
			Dim ds As clsDsPosProductMenu
			Try
				Dim strSQL As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], " & _
					"[ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], " & _
					"[ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], " & _
					"[ProductMenuOutlineSize], [ProductMenuBackgroundColor] " & _
					"FROM [PosProductMenu] " & _
					"WHERE [ProductMenuGuid] = @ProductMenuGuid"

				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()

					Using cmd As New SqlCommand(strSQL, cn)
						cmd.CommandTimeout = 60
						cmd.Parameters.AddWithValue("@ProductMenuGuid", guidProductMenuGuid)

						Using da As New SqlDataAdapter(cmd)
							ds = New clsDsPosProductMenu
							da.Fill(ds, "PosProductMenu")
						End Using
					End Using

					cn.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				clsPerformance.Exception(exThread)
				Throw
			Catch ex As Exception
				clsPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosProductMenu.GetDataSet: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
			End Try
			Return ds
		End Using
	End Function


	''' <summary>
	''' The GUID filter and the validated ORDER BY are combined in one statement. Only the GUID is
	''' bound as a parameter.
	''' </summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal guidProductMenuGuid As System.Guid) As clsDsPosProductMenu
		Using clsPerformance As New modPerformance.TraceObject
			Dim ds As clsDsPosProductMenu
			Try
				' Nothing and "" both pass this check and then fall back to "(SELECT NULL)" in the
				' SQL below.
				If Not Regex.IsMatch(If(strOrderBy, ""), g_strOrderByListPattern) Then
					Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
				End If

				Dim strSQL As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], " & _
					"[ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], " & _
					"[ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], " & _
					"[ProductMenuOutlineSize], [ProductMenuBackgroundColor] " & _
					"FROM [PosProductMenu] " & _
					"WHERE [ProductMenuGuid] = @ProductMenuGuid " & _
					"ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()

					Using cmd As New SqlCommand(strSQL, cn)
						cmd.CommandTimeout = 60
						cmd.Parameters.AddWithValue("@ProductMenuGuid", guidProductMenuGuid)

						Using da As New SqlDataAdapter(cmd)
							ds = New clsDsPosProductMenu
							da.Fill(ds, "PosProductMenu")
						End Using
					End Using

					cn.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				clsPerformance.Exception(exThread)
				Throw
			Catch ex As Exception
				clsPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosProductMenu.GetDataSet: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
			End Try
			Return ds
		End Using
	End Function


	''' <summary>
	''' Runs the same query as GetDataSet(Guid). The query has no TOP clause, so it returns every
	''' row with that GUID, and an empty table when there is none.
	''' </summary>
	Friend Shared Function GetRecord(ByVal guidProductMenuGuid As System.Guid) As clsDsPosProductMenu
		Using clsPerformance As New modPerformance.TraceObject
			Dim ds As clsDsPosProductMenu
			Try
				Dim strSQL As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], " & _
					"[ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], " & _
					"[ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], " & _
					"[ProductMenuOutlineSize], [ProductMenuBackgroundColor] " & _
					"FROM [PosProductMenu] " & _
					"WHERE [ProductMenuGuid] = @ProductMenuGuid"

				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()

					Using cmd As New SqlCommand(strSQL, cn)
						cmd.CommandTimeout = 60
						cmd.Parameters.AddWithValue("@ProductMenuGuid", guidProductMenuGuid)

						Using da As New SqlDataAdapter(cmd)
							ds = New clsDsPosProductMenu
							' The DataSet is returned even when it holds no rows, so callers have
							' to check the row count instead of checking for Nothing.
							da.Fill(ds, "PosProductMenu")
						End Using
					End Using

					cn.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				clsPerformance.Exception(exThread)
				Throw
			Catch ex As Exception
				clsPerformance.Exception(ex)
				Throw New ApplicationException("clsDbPosProductMenu.GetRecord: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
			End Try
			Return ds
		End Using
	End Function


	''' <summary>
	''' Builds the same equality-only filter as GetDataSet(ParamArray). Despite returning a
	''' "record", it places no limit on the number of rows that match.
	''' </summary>
	Friend Shared Function GetRecord(ParamArray aspParams() As SqlParameter) As clsDsPosProductMenu
		Using clsPerformance As New modPerformance.TraceObject
			Dim ds As clsDsPosProductMenu
			Try
				Dim lstWhereClauseParts As New List(Of String)

				Dim strSQL As String = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], " & _
					"[ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], " & _
					"[ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], " & _
					"[ProductMenuOutlineSize], [ProductMenuBackgroundColor] " & _
					"FROM [PosProductMenu]"

				For Each oParam As SqlParameter In aspParams
					If Not oParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParam.ParameterName)
					End If
					lstWhereClauseParts.Add("[" & oParam.ParameterName.Trim("@"c) & "] = " & oParam.ParameterName)
				Next

				If lstWhereClauseParts.Count > 0 Then
					' Passing no parameters makes this return the whole table.
					strSQL = strSQL & " WHERE " & Join(lstWhereClauseParts.ToArray, " AND ")
				End If

				Using cn As New SqlConnection(g_strConnectionString)
					cn.Open()

					Using cmd As New SqlCommand(strSQL, cn)
						cmd.CommandTimeout = 60
						' The same rule holds here: the SqlParameter objects must not already
						' belong to another command's collection.
						cmd.Parameters.AddRange(aspParams)

						Using da As New SqlDataAdapter(cmd)
							ds = New clsDsPosProductMenu
							da.Fill(ds, "PosProductMenu")
						End Using
					End Using

					cn.Close()
				End Using

			Catch exThread As System.Threading.ThreadAbortException
				clsPerformance.Exception(exThread)
				Throw
			Catch ex As Exception
				clsPerformance.Exception(ex)
				' This message names GetRecord, so the wrapped error shows which lookup failed,
				' and the original exception is kept as InnerException.
				Throw New ApplicationException("clsDbPosProductMenu.GetRecord: Error retrieving data from table ""PosProductMenu"": " & ex.Message, ex)
			End Try
			Return ds
		End Using
	End Function


End Class

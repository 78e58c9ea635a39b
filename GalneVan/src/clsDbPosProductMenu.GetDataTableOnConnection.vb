Option Explicit On
Option Strict On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosProductMenu

#Region "SELECT Methods"

	' get data set of all records like
	Friend Shared Function GetRecordLike(ParamArray aspParams() As SqlParameter) As clsDsPosProductMenu
		' Returns every row whose columns satisfy all the given filters, joined with AND. With no
		' parameters there is no WHERE clause and the whole table is returned.
		Using tTrace As New modPerformance.TraceObject()
			Dim dsResult As clsDsPosProductMenu

			Try

				Dim strSQL As String
				Dim alWhere As New List(Of String)   ' used to store the WHERE clauses
				Dim spParam As SqlParameter

				' build the SQL string
				strSQL = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"

				' add WHERE clauses
				For Each spParam In aspParams
					' make sure the parameters start with the "@" symbol
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					' The parameter name without its '@' is used as the column name, so
					' "@ProductMenuPage" filters on [ProductMenuPage]. Each name must match a
					' column of PosProductMenu or the query fails.
					If TypeOf spParam.Value Is String Then
						' String values are matched with LIKE, so the caller supplies any
						' wildcards. A value of "Cof%" for "@ProductMenuText" matches "Coffee",
						' while a value with no wildcard characters matches only the whole text.
						alWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
					Else
						' Values that are not strings are compared with "=". Under the default
						' ANSI_NULLS setting, a DBNull.Value filter matches no row, because NULL
						' never equals anything.
						alWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next

				'If we have any WHERE clauses, add them to the partial SQL
				If alWhere.Count > 0 Then strSQL &= " WHERE " & Join(alWhere.ToArray, " AND ")

				' This method opens its own connection from the global connection string. Every
				' other method here runs on the connection the caller passes in.
				Using scConnection As New SqlConnection(modGlobals.g_strConnectionString)
					' open the database connection
					scConnection.Open()

					Using sqcCommand As New SqlCommand(strSQL, scConnection)
						' This allows 60 seconds per query, twice the SqlCommand default of 30.
						sqcCommand.CommandTimeout = 60
						' This attaches the caller's own parameter objects. A SqlParameter can
						' belong to only one command's collection, so callers must build fresh
						' parameters for every call. Two parameters with the same name cannot be
						' sent in one command, so each column can be filtered only once.
						sqcCommand.Parameters.AddRange(aspParams)

						Using sdaDataAdapter As New SqlDataAdapter(sqcCommand)
							dsResult = New clsDsPosProductMenu
							' The source table name "PosProductMenu" makes the rows land in the
							' typed data set's table of that name instead of a new table called
							' "Table".
							sdaDataAdapter.Fill(dsResult, "PosProductMenu")
						End Using
					End Using

					scConnection.Close()
				End Using

			Catch err As Threading.ThreadAbortException
				' ThreadAbortException is rethrown unwrapped. It must be caught before the general
				' Exception handler, or it would be wrapped in an ApplicationException.
				tTrace.Exception(err)
				Throw
			Catch err As Exception
				tTrace.Exception(err)
				' The original exception is kept as the inner exception, so callers can still
				' reach the SQL error.
				Throw New ApplicationException("clsDbPosProductMenu.GetRecord: Error retrieving data from table ""PosProductMenu"": " & err.Message, err)
			End Try

			' Both catch blocks throw, so this line is reached only after a successful fill, and
			' dsResult is always assigned here.
			GetRecordLike = dsResult
		End Using
	End Function

	' get a single, returned data row object
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrPosProductMenu
		' Returns the first row of the unfiltered table, or Nothing when the table is empty.
		' Without ORDER BY, which row comes first is not defined. Fill opens a closed connection
		' and closes it again, so the caller's connection may be either open or closed.
		Using tTrace As New modPerformance.TraceObject()
			Dim drResult As clsDrPosProductMenu = Nothing

			Try

				Dim strSQL As String

				' build the SQL string
				strSQL = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"

				Using sqcCommand As New SqlCommand(strSQL, scConnection)
					sqcCommand.CommandTimeout = 60

					Using sdaDataAdapter As New SqlDataAdapter(sqcCommand)
						Using dtResult As New clsDtPosProductMenu
							sdaDataAdapter.Fill(dtResult)

							' When several rows come back, only the first is returned and the rest
							' are dropped.
							If dtResult.Rows.Count > 0 Then drResult = CType(dtResult.Rows(0), clsDrPosProductMenu)
						End Using
					End Using
				End Using
			Catch err As Threading.ThreadAbortException
				tTrace.Exception(err)
				Throw
			Catch err As Exception
				tTrace.Exception(err)
				Throw New ApplicationException("clsDbPosProductMenu.GetDataRow: Error retrieving data from table ""PosProductMenu"": " & err.Message, err)
			End Try

			GetDataRow = drResult
		End Using
	End Function

	' GetDataRow - one for each primary key, one for functional keys, one for all keys
	' passed in array
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosProductMenu
		' Exact-match lookup: every parameter, strings included, is compared with "=". Returns the
		' first matching row, or Nothing when none match. With no parameters it behaves like the
		' overload without filters.
		Using tTrace As New modPerformance.TraceObject()
			Dim drResult As clsDrPosProductMenu = Nothing

			Try

				Dim strSQL As String
				Dim alWhere As New List(Of String)   ' used to store the WHERE clauses
				Dim spParam As SqlParameter

				' build the SQL string
				strSQL = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"

				' add WHERE clauses
				For Each spParam In aspParams
					' make sure the parameters start with the "@" symbol
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' Strings are also compared with "=" here, so a '%' in the value is matched
					' literally and not as a wildcard.
					alWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next

				'If we have any WHERE clauses, add them to the partial SQL
				If alWhere.Count > 0 Then strSQL &= " WHERE " & Join(alWhere.ToArray, " AND ")

				Using sqcCommand As New SqlCommand(strSQL, scConnection)
					sqcCommand.CommandTimeout = 60
					sqcCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(sqcCommand)
						Using dtResult As New clsDtPosProductMenu
							sdaDataAdapter.Fill(dtResult)

							' With several matches and no ORDER BY, which row is returned is not
							' defined.
							If dtResult.Rows.Count > 0 Then drResult = CType(dtResult.Rows(0), clsDrPosProductMenu)
						End Using
					End Using
				End Using

			Catch err As Threading.ThreadAbortException
				tTrace.Exception(err)
				Throw
			Catch err As Exception
				tTrace.Exception(err)
				Throw New ApplicationException("clsDbPosProductMenu.GetDataRow: Error retrieving data from table ""PosProductMenu"": " & err.Message, err)
			End Try

			GetDataRow = drResult
		End Using
	End Function

	' GetDataRow - one for each primary key, one for functional keys, one for all keys
	' passed in array
	Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosProductMenu
		' Same as GetDataRow with parameters, except that string values use LIKE and wildcards
		' apply. Returns the first matching row or Nothing.
		Using tTrace As New modPerformance.TraceObject()
			Dim drResult As clsDrPosProductMenu = Nothing

			Try

				Dim strSQL As String
				Dim alWhere As New List(Of String)   ' used to store the WHERE clauses
				Dim spParam As SqlParameter

				' build the SQL string
				strSQL = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"

				' add WHERE clauses
				For Each spParam In aspParams
					' make sure the parameters start with the "@" symbol
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					If TypeOf spParam.Value Is String Then
						alWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
					Else
						alWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next

				'If we have any WHERE clauses, add them to the partial SQL
				If alWhere.Count > 0 Then strSQL &= " WHERE " & Join(alWhere.ToArray, " AND ")

				Using sqcCommand As New SqlCommand(strSQL, scConnection)
					sqcCommand.CommandTimeout = 60
					sqcCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(sqcCommand)
						Using dtResult As New clsDtPosProductMenu
							sdaDataAdapter.Fill(dtResult)

							' A broad pattern such as "%" can match many rows, but only the first
							' is kept.
							If dtResult.Rows.Count > 0 Then drResult = CType(dtResult.Rows(0), clsDrPosProductMenu)
						End Using
					End Using
				End Using

			Catch err As Threading.ThreadAbortException
				tTrace.Exception(err)
				Throw
			Catch err As Exception
				tTrace.Exception(err)
				Throw New ApplicationException("clsDbPosProductMenu.GetDataRow: Error retrieving data from table ""PosProductMenu"": " & err.Message, err)
			End Try

			GetDataRowLike = drResult
		End Using
	End Function

	' GetDataRow - one for each primary key, one for functional keys, one for all keys
	' passed in by value
	Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal guidProductMenuGuid As Guid) As clsDrPosProductMenu
		' Looks up one menu button by its identifier. Returns Nothing when no row has this
		' identifier.
		Using tTrace As New modPerformance.TraceObject()
			Dim drResult As clsDrPosProductMenu = Nothing

			Try

				Dim strSQL As String

				strSQL = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu] WHERE [ProductMenuGuid] = @ProductMenuGuid"

				Using sqcCommand As New SqlCommand(strSQL, scConnection)
					sqcCommand.CommandTimeout = 60
					' AddWithValue infers the uniqueidentifier SQL type from the Guid argument.
					sqcCommand.Parameters.AddWithValue("@ProductMenuGuid", guidProductMenuGuid)

					Using sdaDataAdapter As New SqlDataAdapter(sqcCommand)
						Using dtResult As New clsDtPosProductMenu
							sdaDataAdapter.Fill(dtResult)

							If dtResult.Rows.Count > 0 Then drResult = CType(dtResult.Rows(0), clsDrPosProductMenu)
						End Using
					End Using

				End Using
			Catch err As Threading.ThreadAbortException
				tTrace.Exception(err)
				Throw
			Catch err As Exception
				tTrace.Exception(err)
				Throw New ApplicationException("clsDbPosProductMenu.GetDataRow: Error retrieving data from table ""PosProductMenu"": " & err.Message, err)
			End Try
			GetDataRow = drResult
		End Using
	End Function

	' get a typed data table object of all records
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtPosProductMenu
		' Returns every row of PosProductMenu with no filter or sort order.
		Using tTrace As New modPerformance.TraceObject()
			Dim dtResult As clsDtPosProductMenu

			Try

				Dim strSQL As String
				strSQL = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"

				Using sqcCommand As New SqlCommand(strSQL, scConnection)
					sqcCommand.CommandTimeout = 60

					Using sdaDataAdapter As New SqlDataAdapter(sqcCommand)
						dtResult = New clsDtPosProductMenu
						sdaDataAdapter.Fill(dtResult)
					End Using

				End Using
			Catch err As Threading.ThreadAbortException
				tTrace.Exception(err)
				Throw
			Catch err As Exception
				tTrace.Exception(err)
				Throw New ApplicationException("clsDbPosProductMenu.GetDataTable: Error retrieving data from table ""PosProductMenu"": " & err.Message, err)
			End Try
			GetDataTable = dtResult
		End Using
	End Function

	' get a typed data table object of all records sorted as requested
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtPosProductMenu
		' strOrderBy is inserted into the SQL as text. It must be an ORDER BY list such
		' as "[ProductMenuPage], [ProductMenuYPos]".
		Using tTrace As New modPerformance.TraceObject()
			Dim dtResult As clsDtPosProductMenu

			Try

				Dim strSQL As String

				strSQL = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using sqcCommand As New SqlCommand(strSQL, scConnection)
					sqcCommand.CommandTimeout = 60

					Using sdaDataAdapter As New SqlDataAdapter(sqcCommand)
						dtResult = New clsDtPosProductMenu
						sdaDataAdapter.Fill(dtResult)
					End Using

				End Using

			Catch err As Threading.ThreadAbortException
				tTrace.Exception(err)
				Throw
			Catch err As Exception
				tTrace.Exception(err)
				Throw New ApplicationException("clsDbPosProductMenu.GetDataTable: Error retrieving data from table ""PosProductMenu"": " & err.Message, err)
			End Try

			GetDataTableSort = dtResult
		End Using
	End Function

	' get a typed data table object of all records from an array of parameters
	Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosProductMenu
		' Exact-match filter: every parameter, strings included, is compared with "=". With no
		' parameters all rows are returned. An empty table is returned when nothing matches.
		Using tTrace As New modPerformance.TraceObject()
			Dim dtResult As clsDtPosProductMenu

			Try

				Dim strSQL As String
				Dim alWhere As New List(Of String)   ' used to store the WHERE clauses
				Dim spParam As SqlParameter

				' build the SQL string
				strSQL = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"

				' add WHERE clauses
				For Each spParam In aspParams
					' make sure the parameters start with the "@" symbol
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' As in GetDataRow, the name without '@' is taken as the column name.
					alWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next

				'If we have any WHERE clauses, add them to the partial SQL
				If alWhere.Count > 0 Then strSQL &= " WHERE " & Join(alWhere.ToArray, " AND ")

				Using sqcCommand As New SqlCommand(strSQL, scConnection)
					sqcCommand.CommandTimeout = 60
					sqcCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(sqcCommand)
						dtResult = New clsDtPosProductMenu
						sdaDataAdapter.Fill(dtResult)
					End Using
				End Using

			Catch err As Threading.ThreadAbortException
				tTrace.Exception(err)
				Throw
			Catch err As Exception
				tTrace.Exception(err)
				Throw New ApplicationException("clsDbPosProductMenu.GetDataTable: Error retrieving data from table ""PosProductMenu"": " & err.Message, err)
			End Try

			GetDataTable = dtResult
		End Using
	End Function

	' get a typed data table object of all records from an array of parameters sorted as requested
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosProductMenu
		' Exact-match filter followed by a sort. The ORDER BY text is appended after the WHERE
		' clause, as SQL requires, and must be a column list.
		Using tTrace As New modPerformance.TraceObject()
			Dim dtResult As clsDtPosProductMenu

			Try

				Dim strSQL As String
				Dim alWhere As New List(Of String)   ' used to store the WHERE clauses
				Dim spParam As SqlParameter

				' build the SQL string
				strSQL = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"

				' add WHERE clauses
				For Each spParam In aspParams
					' make sure the parameters start with the "@" symbol
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					' Strings are compared with "=" here. Use GetDataTableLikeSort for wildcard
					' matching.
					alWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
				Next

				'If we have any WHERE clauses, add them to the partial SQL
				If alWhere.Count > 0 Then strSQL &= " WHERE " & Join(alWhere.ToArray, " AND ")

				'Add Sort Order
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using sqcCommand As New SqlCommand(strSQL, scConnection)
					sqcCommand.CommandTimeout = 60
					sqcCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(sqcCommand)
						dtResult = New clsDtPosProductMenu
						sdaDataAdapter.Fill(dtResult)
					End Using
				End Using

			Catch err As Threading.ThreadAbortException
				tTrace.Exception(err)
				Throw
			Catch err As Exception
				tTrace.Exception(err)
				Throw New ApplicationException("clsDbPosProductMenu.GetDataTable: Error retrieving data from table ""PosProductMenu"": " & err.Message, err)
			End Try

			GetDataTableSort = dtResult
		End Using
	End Function

	' get a typed data table object of all records from an array of parameters with Like
	Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosProductMenu
		' Filter in which string values use LIKE and other values use "=". Returns all rows when
		' no parameters are given, and an empty table when nothing matches.
		Using tTrace As New modPerformance.TraceObject()
			Dim dtResult As clsDtPosProductMenu

			Try

				Dim strSQL As String
				Dim alWhere As New List(Of String)   ' used to store the WHERE clauses
				Dim spParam As SqlParameter

				' build the SQL string
				strSQL = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"

				' add WHERE clauses
				For Each spParam In aspParams
					' make sure the parameters start with the "@" symbol
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					If TypeOf spParam.Value Is String Then
						alWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
					Else
						alWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next

				'If we have any WHERE clauses, add them to the partial SQL
				If alWhere.Count > 0 Then strSQL &= " WHERE " & Join(alWhere.ToArray, " AND ")

				Using sqcCommand As New SqlCommand(strSQL, scConnection)
					sqcCommand.CommandTimeout = 60
					sqcCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(sqcCommand)
						dtResult = New clsDtPosProductMenu
						sdaDataAdapter.Fill(dtResult)
					End Using
				End Using


			Catch err As Threading.ThreadAbortException
				tTrace.Exception(err)
				Throw
			Catch err As Exception
				tTrace.Exception(err)
				Throw New ApplicationException("clsDbPosProductMenu.GetDataTable: Error retrieving data from table ""PosProductMenu"": " & err.Message, err)
			End Try

			GetDataTableLike = dtResult
		End Using
	End Function

	' get a typed data table object of all records from an array of parameters with Like sorted as requested
	Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosProductMenu
		' LIKE filter followed by a sort. strOrderBy is appended after the WHERE clause and must
		' be an ORDER BY list.
		Using tTrace As New modPerformance.TraceObject()
			Dim dtResult As clsDtPosProductMenu

			Try

				Dim strSQL As String
				Dim alWhere As New List(Of String)   ' used to store the WHERE clauses
				Dim spParam As SqlParameter

				' build the SQL string
				strSQL = "SELECT [ProductMenuGuid], [ProductMenuParentGuid], [ProductMenuPage], [ProductMenuXPos], [ProductMenuYPos], [ProductMenuWidth], [ProductMenuHeight], [ProductMenuText], [ProductMenuImage], [ProductMenuProductCode], [ProductMenuFont], [ProductMenuFontSize], [ProductMenuFontStyle], [ProductMenuFontAlignment], [ProductMenuFontColor], [ProductMenuFontOutlineColor], [ProductMenuOutlineSize], [ProductMenuBackgroundColor] FROM [PosProductMenu]"

				' add WHERE clauses
				For Each spParam In aspParams
					' make sure the parameters start with the "@" symbol
					If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

					' Only parameters whose Value is a String get LIKE, so a numeric page filter
					' still matches exactly.
					If TypeOf spParam.Value Is String Then
						alWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
					Else
						alWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
					End If
				Next

				'If we have any WHERE clauses, add them to the partial SQL
				If alWhere.Count > 0 Then strSQL &= " WHERE " & Join(alWhere.ToArray, " AND ")

				'Add Sort Order
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using sqcCommand As New SqlCommand(strSQL, scConnection)
					sqcCommand.CommandTimeout = 60
					sqcCommand.Parameters.AddRange(aspParams)

					Using sdaDataAdapter As New SqlDataAdapter(sqcCommand)
						dtResult = New clsDtPosProductMenu
						sdaDataAdapter.Fill(dtResult)
					End Using
				End Using


			Catch err As Threading.ThreadAbortException
				tTrace.Exception(err)
				Throw
			Catch err As Exception
				tTrace.Exception(err)
				Throw New ApplicationException("clsDbPosProductMenu.GetDataTable: Error retrieving data from table ""PosProductMenu"": " & err.Message, err)
			End Try

			GetDataTableLikeSort = dtResult
		End Using
	End Function


#End Region

End Class

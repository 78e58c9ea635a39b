Option Explicit On

Partial Public NotInheritable Class clsDbSupplier

#Region " Public Subroutines "

	''' <summary>
	''' Returns a dataset containing a row that matches the unique fields
	''' </summary>
	Friend Shared Function GetDataSetSort(strOrderBy As String, strfldSupplierCode As String) As clsDsSupplier

		' Opens and closes its own connection from g_strConnectionString. strOrderBy is pasted
		' into the SQL text, so it is first checked to hold only word characters, brackets,
		' whitespace, commas and dots. For example, "[fldSupplierName] DESC, fldSupplierCode"
		' passes, while quotes, semicolons, hyphens and parentheses are rejected.
		Using oTrace As New TraceObject
			Dim dsSupplier As clsDsSupplier
			' The sort check sits inside the Try, so a rejected sort order reaches the caller as
			' an ApplicationException that wraps the "Invalid sort order" one.
			Try

				' Only allow column names, directions and separators in the sort order
				If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)

				' Build Select SQL
				Dim s_strSelectSql As String = "SELECT " _
				 & "[fldSupplierCode], " _
				 & "[fldSupplierName], " _
				 & "[fldSupplierAddress], " _
				 & "[fldSupplierCity], " _
				 & "[fldSupplierPostCode], " _
				 & "[fldSupplierTel], " _
				 & "[fldSupplierFax], " _
				 & "[fldSupplierEmail], " _
				 & "[fldSupplierWeb], " _
				 & "[fldSupplierABN], " _
				 & "[fldSupplierContact1], " _
				 & "[fldSupplierContact2], " _
				 & "[fldSupplierActive], " _
				 & "[fldSupplierState], " _
				 & "[fldSupplierTerms], " _
				 & "[fldSupplierExcludeExport] " _
				 & "FROM [Supplier]" _
				 & " WHERE [fldSupplierCode] = @fldSupplierCode" _
				 & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Open connection.
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					' Create Select command
					Using scCommand As New SqlClient.SqlCommand(s_strSelectSql, scConnection)
						' The timeout is in seconds, double the SqlCommand default of 30.
						scCommand.CommandTimeout = 60
						' AddWithValue takes the parameter type from the String value. A Nothing
						' code leaves the parameter unsent, so the server rejects the query and
						' the caller gets the wrapped error.
						scCommand.Parameters.AddWithValue("@fldSupplierCode", strfldSupplierCode)

						' Create DataAdapter to retrieve data
						Using daData As New SqlClient.SqlDataAdapter(scCommand)

							' Create and fill datatable.
							dsSupplier = New clsDsSupplier
							' Rows go into the data set table named "Supplier", and Fill adds a
							' table of that name if the data set has none. A code that matches
							' nothing gives an empty table, not Nothing.
							daData.Fill(dsSupplier, "Supplier")

						End Using

					End Using

					' Close connection.
					scConnection.Close()

				End Using

			Catch xThreadAbort As Threading.ThreadAbortException
				' This catch is kept ahead of the general one so that a thread abort is traced and
				' rethrown as is instead of being wrapped.
				oTrace.Exception(xThreadAbort)
				Throw
			Catch xExcept As Exception
				oTrace.Exception(xExcept)
				' Every other failure is wrapped here, including the checks thrown inside this
				' Try. The original stays in InnerException, and its message is appended to this
				' one.
				Throw New ApplicationException("clsDbSupplier.GetDataSet: Error retrieving data from table ""Supplier"": " & xExcept.Message, xExcept)
			End Try

			' Each catch throws, so this line is reached only after Fill has run and dsSupplier
			' has been set.
			Return dsSupplier
		End Using
	End Function

	''' <summary>
	''' Returns a dataset containing a row that matches the unique fields
	''' </summary>
	Friend Shared Function GetRecord(strfldSupplierCode As String) As clsDsSupplier

		' The same query as GetDataSetSort without ORDER BY, on its own connection, returning only
		' the rows that carry the given supplier code.
		Using oTrace As New TraceObject
			Dim dsSupplier As clsDsSupplier
			Try

				' Build Select SQL
				Dim s_strSelectSql As String = "SELECT " _
				 & "[fldSupplierCode], " _
				 & "[fldSupplierName], " _
				 & "[fldSupplierAddress], " _
				 & "[fldSupplierCity], " _
				 & "[fldSupplierPostCode], " _
				 & "[fldSupplierTel], " _
				 & "[fldSupplierFax], " _
				 & "[fldSupplierEmail], " _
				 & "[fldSupplierWeb], " _
				 & "[fldSupplierABN], " _
				 & "[fldSupplierContact1], " _
				 & "[fldSupplierContact2], " _
				 & "[fldSupplierActive], " _
				 & "[fldSupplierState], " _
				 & "[fldSupplierTerms], " _
				 & "[fldSupplierExcludeExport] " _
				 & "FROM [Supplier]" _
				 & " WHERE [fldSupplierCode] = @fldSupplierCode"

				' Open connection.
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					' Create Select command
					Using scCommand As New SqlClient.SqlCommand(s_strSelectSql, scConnection)
						scCommand.CommandTimeout = 60
						' As in GetDataSetSort, a Nothing code is not sent and the query fails.
						scCommand.Parameters.AddWithValue("@fldSupplierCode", strfldSupplierCode)

						' Create DataAdapter to retrieve data
						Using daData As New SqlClient.SqlDataAdapter(scCommand)

							' Create and fill datatable.
							dsSupplier = New clsDsSupplier
							daData.Fill(dsSupplier, "Supplier")

						End Using

					End Using

					' Close connection.
					scConnection.Close()

				End Using

			Catch xThreadAbort As Threading.ThreadAbortException
				oTrace.Exception(xThreadAbort)
				Throw
			Catch xExcept As Exception
				oTrace.Exception(xExcept)
				Throw New ApplicationException("clsDbSupplier.GetRecord: Error retrieving data from table ""Supplier"": " & xExcept.Message, xExcept)
			End Try

			Return dsSupplier
		End Using
	End Function


	''' <summary>
	''' Returns a dataset containing all rows matching the parameters
	''' </summary>
	Friend Shared Function GetRecord(ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSupplier

		' Each parameter name, less its '@', is used as the column name, so callers must name
		' parameters after Supplier columns. With no parameters there is no WHERE clause and every
		' row comes back.
		Using oTrace As New TraceObject
			Dim dsSupplier As clsDsSupplier
			Try

				' Build WHERE clause
				Dim s_lstWhereClause As New List(Of String)

				' Build SELECT SQL
				Dim s_strSelectSql As String = "SELECT " _
				 & "[fldSupplierCode], " _
				 & "[fldSupplierName], " _
				 & "[fldSupplierAddress], " _
				 & "[fldSupplierCity], " _
				 & "[fldSupplierPostCode], " _
				 & "[fldSupplierTel], " _
				 & "[fldSupplierFax], " _
				 & "[fldSupplierEmail], " _
				 & "[fldSupplierWeb], " _
				 & "[fldSupplierABN], " _
				 & "[fldSupplierContact1], " _
				 & "[fldSupplierContact2], " _
				 & "[fldSupplierActive], " _
				 & "[fldSupplierState], " _
				 & "[fldSupplierTerms], " _
				 & "[fldSupplierExcludeExport] " _
				 & "FROM [Supplier]"

				' Append parameters to WHERE clause
				For Each oParameter As SqlClient.SqlParameter In aspParams
					' The '@' is required because the same name serves both as the SQL variable
					' and, once trimmed, as the column.
					If Not oParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParameter.ParameterName)
					' For example, "@fldSupplierCity" gives "[fldSupplierCity] =
					' @fldSupplierCity". Trim strips '@' from both ends of the name.
					s_lstWhereClause.Add("[" & oParameter.ParameterName.Trim("@"c) & "] = " & oParameter.ParameterName)
				Next
				' Conditions are joined with AND, so a row must match every parameter.
				If s_lstWhereClause.Count > 0 Then s_strSelectSql &= " WHERE " & Join(s_lstWhereClause.ToArray, " AND ")

				' Open connection.
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					' Create Select command
					Using scCommand As New SqlClient.SqlCommand(s_strSelectSql, scConnection)
						' The caller's SqlParameter objects are added to this command below. A
						' parameter can belong to only one parameter collection at a time, so
						' callers must pass new ones on each call rather than reuse them.
						scCommand.CommandTimeout = 60

						' Add all parameters and their values
						scCommand.Parameters.AddRange(aspParams)

						' Create DataAdapter to retrieve data
						Using daData As New SqlClient.SqlDataAdapter(scCommand)

							' Create and fill data set.
							dsSupplier = New clsDsSupplier
							daData.Fill(dsSupplier, "Supplier")

						End Using

					End Using

					' Close connection.
					scConnection.Close()

				End Using

			Catch xThreadAbort As Threading.ThreadAbortException
				oTrace.Exception(xThreadAbort)
				Throw
			Catch xExcept As Exception
				oTrace.Exception(xExcept)
				Throw New ApplicationException("clsDbSupplier.GetRecord: Error retrieving data from table ""Supplier"": " & xExcept.Message, xExcept)
			End Try

			Return dsSupplier
		End Using
	End Function

	''' <summary>
	''' Returns a dataset containing all rows matching the parameters
	''' </summary>
	Friend Shared Function GetRecordLike(ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSupplier

		' Works like the parameter form of GetRecord, except that string values are matched with
		' LIKE, so the caller supplies any wildcards. Non-string values still use =.
		Using oTrace As New TraceObject
			Dim dsSupplier As clsDsSupplier
			Try

				' Build WHERE clause
				Dim s_lstWhereClause As New List(Of String)

				' Build SELECT SQL
				Dim s_strSelectSql As String = "SELECT " _
				 & "[fldSupplierCode], " _
				 & "[fldSupplierName], " _
				 & "[fldSupplierAddress], " _
				 & "[fldSupplierCity], " _
				 & "[fldSupplierPostCode], " _
				 & "[fldSupplierTel], " _
				 & "[fldSupplierFax], " _
				 & "[fldSupplierEmail], " _
				 & "[fldSupplierWeb], " _
				 & "[fldSupplierABN], " _
				 & "[fldSupplierContact1], " _
				 & "[fldSupplierContact2], " _
				 & "[fldSupplierActive], " _
				 & "[fldSupplierState], " _
				 & "[fldSupplierTerms], " _
				 & "[fldSupplierExcludeExport] " _
				 & "FROM [Supplier]"

				' Append parameters to WHERE clause
				For Each oParameter As SqlClient.SqlParameter In aspParams
					If Not oParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParameter.ParameterName)
					' For example, @fldSupplierName with the value "North%" gives
					' "[fldSupplierName] LIKE @fldSupplierName" and matches names that start with
					' North.
					If TypeOf oParameter.Value Is String Then
						s_lstWhereClause.Add("[" & oParameter.ParameterName.Trim("@"c) & "] LIKE " & oParameter.ParameterName)
					Else
						' The branch is chosen by the type of Value as given, so a number, a
						' Boolean or DBNull takes this path.
						s_lstWhereClause.Add("[" & oParameter.ParameterName.Trim("@"c) & "] = " & oParameter.ParameterName)
					End If
				Next
				If s_lstWhereClause.Count > 0 Then s_strSelectSql &= " WHERE " & Join(s_lstWhereClause.ToArray, " AND ")

				' Open connection.
				Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
					scConnection.Open()

					' Create Select command
					Using scCommand As New SqlClient.SqlCommand(s_strSelectSql, scConnection)
						scCommand.CommandTimeout = 60

						' Add all parameters and their values
						scCommand.Parameters.AddRange(aspParams)

						' Create DataAdapter to retrieve data
						Using daData As New SqlClient.SqlDataAdapter(scCommand)

							' Create and fill data set.
							dsSupplier = New clsDsSupplier
							daData.Fill(dsSupplier, "Supplier")

						End Using

					End Using

					' Close connection.
					scConnection.Close()

				End Using

			Catch xThreadAbort As Threading.ThreadAbortException
				oTrace.Exception(xThreadAbort)
				Throw
			Catch xExcept As Exception
				oTrace.Exception(xExcept)
				Throw New ApplicationException("clsDbSupplier.GetRecord: Error retrieving data from table ""Supplier"": " & xExcept.Message, xExcept)
			End Try

			Return dsSupplier
		End Using
	End Function

#End Region

#Region " Public Methods "

	''' <summary>
	''' Returns a datarow class containing a value from the table
	''' </summary>
	Friend Shared Function GetDataRow(scConnection As SqlClient.SqlConnection) As clsDrSupplier
		' Uses the caller's connection and never closes it. Fill opens a closed connection and
		' closes it again afterwards, and leaves an already open one open. Only the first row of
		' the whole table is returned, or Nothing when the table is empty.
		Using oTrace As New TraceObject
			Dim drSupplier As clsDrSupplier = Nothing
			Try

				' Build Select SQL
				Dim s_strSelectSql As String = "SELECT " _
				 & "[fldSupplierCode], " _
				 & "[fldSupplierName], " _
				 & "[fldSupplierAddress], " _
				 & "[fldSupplierCity], " _
				 & "[fldSupplierPostCode], " _
				 & "[fldSupplierTel], " _
				 & "[fldSupplierFax], " _
				 & "[fldSupplierEmail], " _
				 & "[fldSupplierWeb], " _
				 & "[fldSupplierABN], " _
				 & "[fldSupplierContact1], " _
				 & "[fldSupplierContact2], " _
				 & "[fldSupplierActive], " _
				 & "[fldSupplierState], " _
				 & "[fldSupplierTerms], " _
				 & "[fldSupplierExcludeExport] " _
				 & "FROM [Supplier]"

				' Create Select command
				Using scCommand As New SqlClient.SqlCommand(s_strSelectSql, scConnection)
					scCommand.CommandTimeout = 60

					' Create DataAdapter to retrieve data
					Using daData As New SqlClient.SqlDataAdapter(scCommand)

						' Create and fill datatable.
						Using dtTable As New clsDtSupplier
							daData.Fill(dtTable)

							' Get record (if any)
							If dtTable.Rows.Count > 0 Then
								' With no ORDER BY, this query does not fix which row comes first.
								drSupplier = dtTable.Rows(0)
							End If

						End Using

					End Using

				End Using

			Catch xThreadAbort As Threading.ThreadAbortException
				oTrace.Exception(xThreadAbort)
				Throw
			Catch xExcept As Exception
				oTrace.Exception(xExcept)
				Throw New ApplicationException("clsDbSupplier.GetDataRow: Error retrieving data from table ""Supplier"": " & xExcept.Message, xExcept)
			End Try

			' Nothing means no row was found, so callers must check before use.
			Return drSupplier
		End Using
	End Function

	''' <summary>
	''' Returns a datarow class containing a value from the table
	''' </summary>
	Friend Shared Function GetDataRow(scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter) As clsDrSupplier
		' Like the parameterless GetDataRow, but filtered by equality on each parameter. A filter
		' that matches several suppliers still yields only one row.
		Using oTrace As New TraceObject
			Dim drSupplier As clsDrSupplier = Nothing
			Try

				' Build WHERE clause
				Dim s_lstWhereClause As New List(Of String)

				' Build SELECT SQL
				Dim s_strSelectSql As String = "SELECT " _
				 & "[fldSupplierCode], " _
				 & "[fldSupplierName], " _
				 & "[fldSupplierAddress], " _
				 & "[fldSupplierCity], " _
				 & "[fldSupplierPostCode], " _
				 & "[fldSupplierTel], " _
				 & "[fldSupplierFax], " _
				 & "[fldSupplierEmail], " _
				 & "[fldSupplierWeb], " _
				 & "[fldSupplierABN], " _
				 & "[fldSupplierContact1], " _
				 & "[fldSupplierContact2], " _
				 & "[fldSupplierActive], " _
				 & "[fldSupplierState], " _
				 & "[fldSupplierTerms], " _
				 & "[fldSupplierExcludeExport] " _
				 & "FROM [Supplier]"

				' Append parameters to WHERE clause
				For Each oParameter As SqlClient.SqlParameter In aspParams
					If Not oParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParameter.ParameterName)
					s_lstWhereClause.Add("[" & oParameter.ParameterName.Trim("@"c) & "] = " & oParameter.ParameterName)
				Next
				If s_lstWhereClause.Count > 0 Then s_strSelectSql &= " WHERE " & Join(s_lstWhereClause.ToArray, " AND ")

				' Create Select command
				Using scCommand As New SqlClient.SqlCommand(s_strSelectSql, scConnection)
					scCommand.CommandTimeout = 60

					' Add all parameters and their values
					scCommand.Parameters.AddRange(aspParams)

					' Create DataAdapter to retrieve data
					Using daData As New SqlClient.SqlDataAdapter(scCommand)

						' Create and fill datatable.
						Using dtTable As New clsDtSupplier
							daData.Fill(dtTable)

							' Get record (if any)
							If dtTable.Rows.Count > 0 Then
								' Any further matching rows are dropped with dtTable.
								drSupplier = dtTable.Rows(0)
							End If

						End Using

					End Using

				End Using

			Catch xThreadAbort As Threading.ThreadAbortException
				oTrace.Exception(xThreadAbort)
				Throw
			Catch xExcept As Exception
				oTrace.Exception(xExcept)
				Throw New ApplicationException("clsDbSupplier.GetDataRow: Error retrieving data from table ""Supplier"": " & xExcept.Message, xExcept)
			End Try

			Return drSupplier
		End Using
	End Function

	''' <summary>
	''' Returns a datarow class containing a value from the table
	''' </summary>
	Friend Shared Function GetDataRowLike(scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter) As clsDrSupplier
		' Applies LIKE to string values as GetRecordLike does, but on the caller's connection. A
		' pattern that matches many suppliers returns just the first.
		Using oTrace As New TraceObject
			Dim drSupplier As clsDrSupplier = Nothing
			Try

				' Build WHERE clause
				Dim s_lstWhereClause As New List(Of String)

				' Build SELECT SQL
				Dim s_strSelectSql As String = "SELECT " _
				 & "[fldSupplierCode], " _
				 & "[fldSupplierName], " _
				 & "[fldSupplierAddress], " _
				 & "[fldSupplierCity], " _
				 & "[fldSupplierPostCode], " _
				 & "[fldSupplierTel], " _
				 & "[fldSupplierFax], " _
				 & "[fldSupplierEmail], " _
				 & "[fldSupplierWeb], " _
				 & "[fldSupplierABN], " _
				 & "[fldSupplierContact1], " _
				 & "[fldSupplierContact2], " _
				 & "[fldSupplierActive], " _
				 & "[fldSupplierState], " _
				 & "[fldSupplierTerms], " _
				 & "[fldSupplierExcludeExport] " _
				 & "FROM [Supplier]"

				' Append parameters to WHERE clause
				For Each oParameter As SqlClient.SqlParameter In aspParams
					If Not oParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParameter.ParameterName)
					If TypeOf oParameter.Value Is String Then
						s_lstWhereClause.Add("[" & oParameter.ParameterName.Trim("@"c) & "] LIKE " & oParameter.ParameterName)
					Else
						s_lstWhereClause.Add("[" & oParameter.ParameterName.Trim("@"c) & "] = " & oParameter.ParameterName)
					End If
				Next
				If s_lstWhereClause.Count > 0 Then s_strSelectSql &= " WHERE " & Join(s_lstWhereClause.ToArray, " AND ")

				' Create Select command
				Using scCommand As New SqlClient.SqlCommand(s_strSelectSql, scConnection)
					scCommand.CommandTimeout = 60

					' Add all parameters and their values
					scCommand.Parameters.AddRange(aspParams)

					' Create DataAdapter to retrieve data
					Using daData As New SqlClient.SqlDataAdapter(scCommand)

						' Create and fill datatable.
						Using dtTable As New clsDtSupplier
							daData.Fill(dtTable)

							' Get record (if any)
							If dtTable.Rows.Count > 0 Then
								drSupplier = dtTable.Rows(0)
							End If

						End Using

					End Using

				End Using

			Catch xThreadAbort As Threading.ThreadAbortException
				oTrace.Exception(xThreadAbort)
				Throw
			Catch xExcept As Exception
				oTrace.Exception(xExcept)
				Throw New ApplicationException("clsDbSupplier.GetDataRow: Error retrieving data from table ""Supplier"": " & xExcept.Message, xExcept)
			End Try

			Return drSupplier
		End Using
	End Function

	''' <summary>
	''' Returns a datarow class containing a value from the table
	''' </summary>
	Friend Shared Function GetDataRow(scConnection As SqlClient.SqlConnection, strfldSupplierCode As String) As clsDrSupplier
		' Runs on the caller's connection. A Nothing code is not sent, so the query fails with a
		' wrapped error.
		Using oTrace As New TraceObject
			Dim drSupplier As clsDrSupplier = Nothing
			Try

				' Build Select SQL
				Dim s_strSelectSql As String = "SELECT " _
				 & "[fldSupplierCode], " _
				 & "[fldSupplierName], " _
				 & "[fldSupplierAddress], " _
				 & "[fldSupplierCity], " _
				 & "[fldSupplierPostCode], " _
				 & "[fldSupplierTel], " _
				 & "[fldSupplierFax], " _
				 & "[fldSupplierEmail], " _
				 & "[fldSupplierWeb], " _
				 & "[fldSupplierABN], " _
				 & "[fldSupplierContact1], " _
				 & "[fldSupplierContact2], " _
				 & "[fldSupplierActive], " _
				 & "[fldSupplierState], " _
				 & "[fldSupplierTerms], " _
				 & "[fldSupplierExcludeExport] " _
				 & "FROM [Supplier]" _
				 & " WHERE [fldSupplierCode] = @fldSupplierCode"

				' Create Select command
				Using scCommand As New SqlClient.SqlCommand(s_strSelectSql, scConnection)
					scCommand.CommandTimeout = 60

					' The type is inferred from the String value, as in GetRecord.
					scCommand.Parameters.AddWithValue("@fldSupplierCode", strfldSupplierCode)


					' Create DataAdapter to retrieve data
					Using daData As New SqlClient.SqlDataAdapter(scCommand)

						' Create and fill datatable.
						Using dtTable As New clsDtSupplier
							daData.Fill(dtTable)

							' Get record (if any)
							If dtTable.Rows.Count > 0 Then
								drSupplier = dtTable.Rows(0)
							End If

						End Using

					End Using

				End Using

			Catch xThreadAbort As Threading.ThreadAbortException
				oTrace.Exception(xThreadAbort)
				Throw
			Catch xExcept As Exception
				oTrace.Exception(xExcept)
				Throw New ApplicationException("clsDbSupplier.GetDataRow: Error retrieving data from table ""Supplier"": " & xExcept.Message, xExcept)
			End Try

			Return drSupplier
		End Using
	End Function


	''' <summary>
	''' Returns a datatable class containing the selected data from the table
	''' </summary>
	Friend Shared Function GetDataTable(scConnection As SqlClient.SqlConnection) As clsDtSupplier
		' Returns every supplier row on the caller's connection. An empty table gives an empty
		' clsDtSupplier, not Nothing.
		Using oTrace As New TraceObject
			Dim dtSupplier As clsDtSupplier
			Try

				' Build Select SQL
				Dim s_strSelectSql As String = "SELECT " _
				 & "[fldSupplierCode], " _
				 & "[fldSupplierName], " _
				 & "[fldSupplierAddress], " _
				 & "[fldSupplierCity], " _
				 & "[fldSupplierPostCode], " _
				 & "[fldSupplierTel], " _
				 & "[fldSupplierFax], " _
				 & "[fldSupplierEmail], " _
				 & "[fldSupplierWeb], " _
				 & "[fldSupplierABN], " _
				 & "[fldSupplierContact1], " _
				 & "[fldSupplierContact2], " _
				 & "[fldSupplierActive], " _
				 & "[fldSupplierState], " _
				 & "[fldSupplierTerms], " _
				 & "[fldSupplierExcludeExport] " _
				 & "FROM [Supplier]"

				' Create Select command
				Using scCommand As New SqlClient.SqlCommand(s_strSelectSql, scConnection)
					scCommand.CommandTimeout = 60

					' Create DataAdapter to retrieve data
					Using daData As New SqlClient.SqlDataAdapter(scCommand)

						' Create and fill datatable.
						dtSupplier = New clsDtSupplier
						daData.Fill(dtSupplier)

					End Using

				End Using

			Catch xThreadAbort As Threading.ThreadAbortException
				oTrace.Exception(xThreadAbort)
				Throw
			Catch xExcept As Exception
				oTrace.Exception(xExcept)
				Throw New ApplicationException("clsDbSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & xExcept.Message, xExcept)
			End Try

			Return dtSupplier
		End Using
	End Function

	''' <summary>
	''' Returns a datatable class containing the selected data from the table
	''' </summary>
	Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlClient.SqlConnection) As clsDtSupplier
		' Runs on the caller's connection. The sort order goes through the same pattern check as
		' GetDataSetSort.
		Using oTrace As New TraceObject
			Dim dtSupplier As clsDtSupplier
			Try

				' Only allow column names, directions and separators in the sort order
				If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)

				' Build Select SQL
				Dim s_strSelectSql As String = "SELECT " _
				 & "[fldSupplierCode], " _
				 & "[fldSupplierName], " _
				 & "[fldSupplierAddress], " _
				 & "[fldSupplierCity], " _
				 & "[fldSupplierPostCode], " _
				 & "[fldSupplierTel], " _
				 & "[fldSupplierFax], " _
				 & "[fldSupplierEmail], " _
				 & "[fldSupplierWeb], " _
				 & "[fldSupplierABN], " _
				 & "[fldSupplierContact1], " _
				 & "[fldSupplierContact2], " _
				 & "[fldSupplierActive], " _
				 & "[fldSupplierState], " _
				 & "[fldSupplierTerms], " _
				 & "[fldSupplierExcludeExport] " _
				 & "FROM [Supplier]" _
				 & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Create Select command
				Using scCommand As New SqlClient.SqlCommand(s_strSelectSql, scConnection)
					scCommand.CommandTimeout = 60

					' Create DataAdapter to retrieve data
					Using daData As New SqlClient.SqlDataAdapter(scCommand)

						' Create and fill datatable.
						dtSupplier = New clsDtSupplier
						daData.Fill(dtSupplier)

					End Using

				End Using

			Catch xThreadAbort As Threading.ThreadAbortException
				oTrace.Exception(xThreadAbort)
				Throw
			Catch xExcept As Exception
				oTrace.Exception(xExcept)
				Throw New ApplicationException("clsDbSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & xExcept.Message, xExcept)
			End Try

			Return dtSupplier
		End Using
	End Function

	''' <summary>
	''' Returns a datatable class containing the selected data from the table
	''' </summary>
	Friend Shared Function GetDataTable(scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter) As clsDtSupplier
		' Applies an equality filter on the caller's connection. With no parameters it returns all
		' rows, just like the one-argument form.
		Using oTrace As New TraceObject
			Dim dtSupplier As clsDtSupplier
			Try

				' Build WHERE clause
				Dim s_lstWhereClause As New List(Of String)

				' Build SELECT SQL
				Dim s_strSelectSql As String = "SELECT " _
				 & "[fldSupplierCode], " _
				 & "[fldSupplierName], " _
				 & "[fldSupplierAddress], " _
				 & "[fldSupplierCity], " _
				 & "[fldSupplierPostCode], " _
				 & "[fldSupplierTel], " _
				 & "[fldSupplierFax], " _
				 & "[fldSupplierEmail], " _
				 & "[fldSupplierWeb], " _
				 & "[fldSupplierABN], " _
				 & "[fldSupplierContact1], " _
				 & "[fldSupplierContact2], " _
				 & "[fldSupplierActive], " _
				 & "[fldSupplierState], " _
				 & "[fldSupplierTerms], " _
				 & "[fldSupplierExcludeExport] " _
				 & "FROM [Supplier]"

				' Append parameters to WHERE clause
				For Each oParameter As SqlClient.SqlParameter In aspParams
					If Not oParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParameter.ParameterName)
					s_lstWhereClause.Add("[" & oParameter.ParameterName.Trim("@"c) & "] = " & oParameter.ParameterName)
				Next
				If s_lstWhereClause.Count > 0 Then s_strSelectSql &= " WHERE " & Join(s_lstWhereClause.ToArray, " AND ")

				' Create Select command
				Using scCommand As New SqlClient.SqlCommand(s_strSelectSql, scConnection)
					scCommand.CommandTimeout = 60

					' Add all parameters and their values
					scCommand.Parameters.AddRange(aspParams)

					' Create DataAdapter to retrieve data
					Using daData As New SqlClient.SqlDataAdapter(scCommand)

						' Create and fill datatable.
						dtSupplier = New clsDtSupplier
						daData.Fill(dtSupplier)

					End Using

				End Using

			Catch xThreadAbort As Threading.ThreadAbortException
				oTrace.Exception(xThreadAbort)
				Throw
			Catch xExcept As Exception
				oTrace.Exception(xExcept)
				Throw New ApplicationException("clsDbSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & xExcept.Message, xExcept)
			End Try

			Return dtSupplier
		End Using
	End Function

	''' <summary>
	''' Returns a datatable class containing the selected data from the table
	''' </summary>
	Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter) As clsDtSupplier
		' Combines the equality filter of GetDataTable with the checked sort order. The parameters
		' must be new objects on each call, as noted in GetRecord.
		Using oTrace As New TraceObject
			Dim dtSupplier As clsDtSupplier
			Try

				' Only allow column names, directions and separators in the sort order
				If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)

				' Build WHERE clause
				Dim s_lstWhereClause As New List(Of String)

				' Build SELECT SQL
				Dim s_strSelectSql As String = "SELECT " _
				 & "[fldSupplierCode], " _
				 & "[fldSupplierName], " _
				 & "[fldSupplierAddress], " _
				 & "[fldSupplierCity], " _
				 & "[fldSupplierPostCode], " _
				 & "[fldSupplierTel], " _
				 & "[fldSupplierFax], " _
				 & "[fldSupplierEmail], " _
				 & "[fldSupplierWeb], " _
				 & "[fldSupplierABN], " _
				 & "[fldSupplierContact1], " _
				 & "[fldSupplierContact2], " _
				 & "[fldSupplierActive], " _
				 & "[fldSupplierState], " _
				 & "[fldSupplierTerms], " _
				 & "[fldSupplierExcludeExport] " _
				 & "FROM [Supplier]"

				' Append parameters to WHERE clause
				For Each oParameter As SqlClient.SqlParameter In aspParams
					If Not oParameter.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & oParameter.ParameterName)
					s_lstWhereClause.Add("[" & oParameter.ParameterName.Trim("@"c) & "] = " & oParameter.ParameterName)
				Next
				If s_lstWhereClause.Count > 0 Then s_strSelectSql &= " WHERE " & Join(s_lstWhereClause.ToArray, " AND ")

				' ORDER BY must follow the WHERE clause, so it is appended only after the
				' conditions are joined.
				s_strSelectSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' Create Select command
				Using scCommand As New SqlClient.SqlCommand(s_strSelectSql, scConnection)
					scCommand.CommandTimeout = 60

					' Add all parameters and their values
					scCommand.Parameters.AddRange(aspParams)

					' Create DataAdapter to retrieve data
					Using daData As New SqlClient.SqlDataAdapter(scCommand)

						' Create and fill datatable.
						dtSupplier = New clsDtSupplier
						daData.Fill(dtSupplier)

					End Using

				End Using

			Catch xThreadAbort As Threading.ThreadAbortException
				oTrace.Exception(xThreadAbort)
				Throw
			Catch xExcept As Exception
				oTrace.Exception(xExcept)
				Throw New ApplicationException("clsDbSupplier.GetDataTable: Error retrieving data from table ""Supplier"": " & xExcept.Message, xExcept)
			End Try

			Return dtSupplier
		End Using
	End Function

#End Region

End Class

Partial Public NotInheritable Class clsDbCalendar

#Region " Methods - GetDataSet() "

	''' <summary>Retrieves the record from the data base and stores it in a typed data set.</summary>
	''' <param name="aspParams">Array of SQL parameters used to filter the data.  Multiple whenever encountered.  Leading '@' is required.</param>
	''' <returns>A type data set.</returns>
	''' <remarks></remarks>
	Friend Shared Function GetDataSet(scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsCalendar
		Using op As New modPerformance.TraceObject
			Dim ds As clsDsCalendar
			Try
				Dim lst As New List(Of String)
				Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

				' Add the filter parameters to the SQL statement.  Support exact match only.
				For Each sp As SqlClient.SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then
						' This throw sits inside the Try, so the generic catch below wraps it in a
						' second ApplicationException that keeps this one as its inner exception.
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					End If

					' The parameter name without its '@' becomes the column name, so "@Name"
					' filters [Name] and must name a column of [Calendar]. Trim also removes
					' trailing '@' characters, although only the leading one is checked.
					lst.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
				Next
				If lst.Count > 0 Then
					' Filters are joined with AND, so a row must match every parameter. For
					' "@Name" and "@IsPublicHoliday" this gives " WHERE [Name] = @Name AND
					' [IsPublicHoliday] = @IsPublicHoliday". With no parameters there is no WHERE
					' clause and every row is returned.
					strSQL &= " WHERE " & String.Join(" AND ", lst.ToArray)
				End If

				' create the data adapter to retrieve the data from the database.
				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
					' Sixty seconds replaces the SqlCommand default of thirty.
					scCommand.CommandTimeout = 60
					' The parameters are added after the SQL is built, and each placeholder in the
					' WHERE clause is satisfied by the parameter it was built from.
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						ds = New clsDsCalendar
						' The name "Calendar" maps the result onto the data set's Calendar table;
						' a different name would make the adapter add a new table instead. Fill
						' opens a closed connection and closes it afterwards, but leaves an open
						' one open.
						sdaAdapter.Fill(ds, "Calendar")
					End Using
				End Using

			Catch rtaex As Threading.ThreadAbortException
				' ThreadAbortException is caught first so that it is rethrown unchanged instead of
				' being wrapped by the generic catch below.
				op.Exception(rtaex)
				Throw
			Catch ex As Exception
				op.Exception(ex)
				' The original exception is kept as the inner exception so the SQL error is not
				' lost.
				Throw New ApplicationException("clsDbCalendar.GetDataSet: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try

			' Both catch blocks rethrow, so this line runs only after a successful fill. No
			' matching rows gives an empty data set, never Nothing.
			Return ds
		End Using
	End Function

	''' <summary>Retrieves the record from the data base and stores it in a typed data set.</summary>
	''' <param name="aspParams">Array of SQL parameters used to filter the data.  Multiple whenever encountered.  Leading '@' is required.</param>
	''' <returns>A type data set.</returns>
	''' <remarks></remarks>
	Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsCalendar
		Using op As New modPerformance.TraceObject
			Dim ds As clsDsCalendar
			Try
				Dim lst As New List(Of String)
				Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

				' Add the filter parameters to the SQL statement.  Support exact match only.
				For Each sp As SqlClient.SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					End If

					' The column name is taken from the parameter name, as in GetDataSet, and the
					' filters are joined with AND.
					lst.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
				Next
				If lst.Count > 0 Then
					strSQL &= " WHERE " & String.Join(" AND ", lst.ToArray)
				End If
				' strOrderBy is appended as given after the WHERE clause, so it must be a valid
				' ORDER BY list such as "[CalendarDate] DESC".
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' create the data adapter to retrieve the data from the database.
				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						ds = New clsDsCalendar
						sdaAdapter.Fill(ds, "Calendar")
					End Using
				End Using

			Catch rtaex As Threading.ThreadAbortException
				op.Exception(rtaex)
				Throw
			Catch ex As Exception
				op.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.GetDataSet: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try

			Return ds
		End Using
	End Function

	''' <summary>Retrieves the record from the data base and stores it in a typed data set.</summary>
	''' <param name="aspParams">Array of SQL parameters used to filter the data.  Multiple whenever encountered.  Leading '@' is required.</param>
	''' <returns>A type data set.</returns>
	''' <remarks></remarks>
	Friend Shared Function GetDataSetLike(scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsCalendar
		Using op As New modPerformance.TraceObject
			Dim ds As clsDsCalendar
			Try
				Dim lst As New List(Of String)
				Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

				' Add the filter parameters to the SQL statement.  Support exact match, unless parameter valye is a string.  In
				' this case support LIKE.
				For Each sp As SqlClient.SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					End If

					' The operator depends on the runtime type of Value, not on SqlDbType. A
					' String gives LIKE, so the caller supplies any '%' or '_' wildcards.
					' DBNull.Value is not a String, so it produces "= @x". Under the default
					' ANSI_NULLS setting this matches no row, because NULL never compares equal.
					If TypeOf sp.Value Is String Then
						lst.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
					Else
						' Non-string values such as dates, integers and booleans are matched
						' exactly.
						lst.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
					End If
				Next
				If lst.Count > 0 Then
					strSQL &= " WHERE " & String.Join(" AND ", lst.ToArray)
				End If

				' create the data adapter to retrieve the data from the database.
				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						ds = New clsDsCalendar
						sdaAdapter.Fill(ds, "Calendar")
					End Using
				End Using

			Catch rtaex As Threading.ThreadAbortException
				op.Exception(rtaex)
				Throw
			Catch ex As Exception
				op.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.GetDataSet: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try

			Return ds
		End Using
	End Function

	''' <summary>Retrieves the record from the data base and stores it in a typed data set.</summary>
	''' <param name="aspParams">Array of SQL parameters used to filter the data.  Multiple whenever encountered.  Leading '@' is required.</param>
	''' <returns>A type data set.</returns>
	''' <remarks></remarks>
	Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsCalendar
		Using op As New modPerformance.TraceObject
			Dim ds As clsDsCalendar
			Try
				Dim lst As New List(Of String)
				Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

				' Add the filter parameters to the SQL statement.  Support exact match, unless parameter valye is a string.  In
				' this case support LIKE.
				For Each sp As SqlClient.SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					End If

					' A String value gives LIKE and any other value gives equality, as in
					' GetDataSetLike.
					If TypeOf sp.Value Is String Then
						lst.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
					Else
						lst.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
					End If
				Next
				If lst.Count > 0 Then
					strSQL &= " WHERE " & String.Join(" AND ", lst.ToArray)
				End If
				' strOrderBy follows the WHERE clause and must be a valid ORDER BY list.
				strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				' create the data adapter to retrieve the data from the database.
				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						ds = New clsDsCalendar
						sdaAdapter.Fill(ds, "Calendar")
					End Using
				End Using

			Catch rtaex As Threading.ThreadAbortException
				op.Exception(rtaex)
				Throw
			Catch ex As Exception
				op.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.GetDataSet: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try

			Return ds
		End Using
	End Function

	''' <summary>Retrieves the record from the data base and stores it in a typed data set.</summary>
	''' <param name="scConnection">SQL connection object.</param>
	''' <param name="intCalendarID">Equality filters on the Calendar fields. Mapped to concatenated WHERE clause params.</param>
	''' <returns>A type data set.</returns>
	''' <remarks></remarks>
	Friend Shared Function GetDataSet(scConnection As SqlClient.SqlConnection, intCalendarID As Integer) As clsDsCalendar
		Using op As New modPerformance.TraceObject
			Dim ds As clsDsCalendar
			Try
				' A CalendarID with no matching row yields an empty data set rather than an error.
				Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar] WHERE [CalendarID] = @CalendarID"

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					' AddWithValue infers the SQL type from the Integer argument.
					scCommand.Parameters.AddWithValue("@CalendarID", intCalendarID)
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						ds = New clsDsCalendar
						sdaAdapter.Fill(ds, "Calendar")
					End Using
				End Using

			Catch rtaex As Threading.ThreadAbortException
				op.Exception(rtaex)
				Throw
			Catch ex As Exception
				op.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.GetDataSet: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try

			Return ds
		End Using
	End Function

	''' <summary>Retrieves the record from the data base and stores it in a typed data set.</summary>
	''' <param name="intCalendarID">Equality filters on the Calendar fields. Mapped to concatenated WHERE clause params.</param>
	''' <returns>A type data set.</returns>
	''' <remarks></remarks>
	Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, intCalendarID As Integer) As clsDsCalendar
		Using op As New modPerformance.TraceObject
			Dim ds As clsDsCalendar
			Try
				' Sorting is applied after the ID filter. strOrderBy is appended as given and must
				' be a valid ORDER BY list.
				Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar] WHERE [CalendarID] = @CalendarID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@CalendarID", intCalendarID)
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						ds = New clsDsCalendar
						sdaAdapter.Fill(ds, "Calendar")
					End Using
				End Using

			Catch rtaex As Threading.ThreadAbortException
				op.Exception(rtaex)
				Throw
			Catch ex As Exception
				op.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.GetDataSet: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try

			Return ds
		End Using
	End Function

#End Region

#Region " Methods - GetRecord() "

	''' <summary>Retrieves the record from the data base and stores it in a typed data set.</summary>
	''' <param name="scConnection">SQL connection object.</param>
	''' <param name="intCalendarID">Equality filters on the Calendar fields. Mapped to concatenated WHERE clause params.</param>
	''' <returns>A type data set.</returns>
	''' <remarks></remarks>
	Friend Shared Function GetRecord(scConnection As SqlClient.SqlConnection, intCalendarID As Integer) As clsDsCalendar
		Using op As New modPerformance.TraceObject
			Dim ds As clsDsCalendar
			Try
				' This is the same query as GetDataSet by ID, and it also returns a whole data
				' set, not a single row.
				Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar] WHERE [CalendarID] = @CalendarID"

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@CalendarID", intCalendarID)
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						ds = New clsDsCalendar
						sdaAdapter.Fill(ds, "Calendar")
					End Using
				End Using

			Catch rtaex As Threading.ThreadAbortException
				op.Exception(rtaex)
				Throw
			Catch ex As Exception
				op.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.GetRecord: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try

			Return ds
		End Using
	End Function

	''' <summary>Retrieves the record from the data base and stores it in a typed data set.</summary>
	''' <param name="aspParams">Array of SQL parameters used to filter the data.  Multiple whenever encountered.  Leading '@' is required.</param>
	''' <returns>A type data set.</returns>
	''' <remarks></remarks>
	Friend Shared Function GetRecord(scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsCalendar
		Using op As New modPerformance.TraceObject
			Dim ds As clsDsCalendar
			Try
				Dim lst As New List(Of String)
				Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

				' Add the filter parameters to the SQL statement.  Support exact match only.
				For Each sp As SqlClient.SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					End If

					' The column name is taken from the parameter name, and the filters are joined
					' with AND.
					lst.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
				Next
				If lst.Count > 0 Then
					strSQL &= " WHERE " & String.Join(" AND ", lst.ToArray)
				End If

				' create the data adapter to retrieve the data from the database.
				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						ds = New clsDsCalendar
						sdaAdapter.Fill(ds, "Calendar")
					End Using
				End Using

			Catch rtaex As Threading.ThreadAbortException
				op.Exception(rtaex)
				Throw
			Catch ex As Exception
				op.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.GetRecord: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try

			Return ds
		End Using
	End Function

	''' <summary>Retrieves the record from the data base and stores it in a typed data set.</summary>
	''' <param name="aspParams">Array of SQL parameters used to filter the data.  Multiple whenever encountered.  Leading '@' is required.</param>
	''' <returns>A type data set.</returns>
	''' <remarks></remarks>
	Friend Shared Function GetRecordLike(scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsCalendar
		Using op As New modPerformance.TraceObject
			Dim ds As clsDsCalendar
			Try
				Dim lst As New List(Of String)
				Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

				' Add the filter parameters to the SQL statement.  Support exact match, unless parameter valye is a string.  In
				' this case support LIKE.
				For Each sp As SqlClient.SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					End If

					' A String value gives LIKE with caller-supplied wildcards, and any other
					' value gives equality.
					If TypeOf sp.Value Is String Then
						lst.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
					Else
						lst.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
					End If
				Next
				If lst.Count > 0 Then
					strSQL &= " WHERE " & String.Join(" AND ", lst.ToArray)
				End If

				' create the data adapter to retrieve the data from the database.
				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						ds = New clsDsCalendar
						sdaAdapter.Fill(ds, "Calendar")
					End Using
				End Using

			Catch rtaex As Threading.ThreadAbortException
				op.Exception(rtaex)
				Throw
			Catch ex As Exception
				op.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.GetRecord: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try

			Return ds
		End Using
	End Function

#End Region

#Region " Methods - GetDataRow() "

	''' <summary>Retrieves the record from the data base and stores it in a data row object.</summary>
	''' <returns>A type data set with a single record.</returns>
	''' <remarks></remarks>
	Friend Shared Function GetDataRow(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As clsDbCalendar.clsDrCalendar
		Using op As New modPerformance.TraceObject
			Dim dr As clsDbCalendar.clsDrCalendar = Nothing
			Try
				' With no WHERE clause and no ORDER BY, the returned row is whichever one the
				' server delivers first.
				Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

				' When the connection has a pending local transaction, SqlCommand refuses to
				' execute unless that transaction is passed here. Nothing is passed when no
				' transaction is open.
				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Using dt As New clsDbCalendar.clsDtCalendar
							sdaAdapter.Fill(dt)
							' An empty result leaves dr as Nothing, so callers must check for it
							' before use.
							If dt.Rows.Count > 0 Then
								dr = CType(dt.Rows(0), clsDbCalendar.clsDrCalendar)
							End If
						End Using
					End Using
				End Using

			Catch rtaex As Threading.ThreadAbortException
				op.Exception(rtaex)
				Throw
			Catch ex As Exception
				op.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.GetDataRow: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try

			Return dr
		End Using
	End Function

	''' <summary>Retrieves the record from the data base and stores it in a data row object.</summary>
	''' <param name="aspParams">Array of SQL parameters used to filter the data.  Multiple whenever encountered.  Leading '@' is required.</param>
	''' <returns>A type data set with a single record.</returns>
	''' <remarks></remarks>
	Friend Shared Function GetDataRow(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter) As clsDbCalendar.clsDrCalendar
		Using op As New modPerformance.TraceObject
			Dim dr As clsDbCalendar.clsDrCalendar = Nothing
			Try
				Dim lst As New List(Of String)
				Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

				' Add the filter parameters to the SQL statement.  Support exact match only.
				For Each sp As SqlClient.SqlParameter In aspParams
					' This check runs before any SQL is sent. Its exception is wrapped by the
					' generic catch below.
					If Not sp.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					End If

					lst.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
				Next
				If lst.Count > 0 Then
					strSQL &= " WHERE " & String.Join(" AND ", lst.ToArray)
				End If

				' create the data adapter to retrieve the data from the database.
				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Using dt As New clsDbCalendar.clsDtCalendar
							sdaAdapter.Fill(dt)
							' Only the first matching row is returned. Without an ORDER BY, which
							' row comes first is not defined when several match.
							If dt.Rows.Count > 0 Then
								dr = CType(dt.Rows(0), clsDbCalendar.clsDrCalendar)
							End If
						End Using
					End Using
				End Using

			Catch rtaex As Threading.ThreadAbortException
				op.Exception(rtaex)
				Throw
			Catch ex As Exception
				op.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.GetDataRow: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try

			' This returns Nothing when no row matches the filters.
			Return dr
		End Using
	End Function

	''' <summary>Retrieves the record from the data base and stores it in a data row object.</summary>
	''' <param name="aspParams">Array of SQL parameters used to filter the data.  Multiple whenever encountered.  Leading '@' is required.</param>
	''' <returns>A type data set with a single record.</returns>
	''' <remarks></remarks>
	Friend Shared Function GetDataRowLike(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter) As clsDbCalendar.clsDrCalendar
		Using op As New modPerformance.TraceObject
			Dim dr As clsDbCalendar.clsDrCalendar = Nothing
			Try
				Dim lst As New List(Of String)
				Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

				' Add the filter parameters to the SQL statement.  Support exact match, unless parameter valye is a string.  In
				' this case support LIKE.
				For Each sp As SqlClient.SqlParameter In aspParams
					If Not sp.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
					End If

					' A String value gives LIKE with caller-supplied wildcards, and any other
					' value, including DBNull.Value, gives equality.
					If TypeOf sp.Value Is String Then
						lst.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
					Else
						lst.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
					End If
				Next
				If lst.Count > 0 Then
					strSQL &= " WHERE " & String.Join(" AND ", lst.ToArray)
				End If

				' create the data adapter to retrieve the data from the database.
				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddRange(aspParams)
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Using dt As New clsDbCalendar.clsDtCalendar
							sdaAdapter.Fill(dt)
							If dt.Rows.Count > 0 Then
								' With a pattern match several rows can qualify, and only the
								' first one delivered is kept.
								dr = CType(dt.Rows(0), clsDbCalendar.clsDrCalendar)
							End If
						End Using
					End Using
				End Using

			Catch rtaex As Threading.ThreadAbortException
				op.Exception(rtaex)
				Throw
			Catch ex As Exception
				op.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.GetDataRow: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try

			Return dr
		End Using
	End Function

	''' <summary>Retrieves the record from the data base and stores it in a data row object.</summary>
	''' <param name="scConnection">SQL connection object.</param>
	''' <param name="intCalendarID">Equality filters on the Calendar fields. Mapped to concatenated WHERE clause params.</param>
	''' <returns>A type data set with a single record.</returns>
	''' <remarks></remarks>
	Friend Shared Function GetDataRow(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, intCalendarID As Integer) As clsDbCalendar.clsDrCalendar
		Using op As New modPerformance.TraceObject
			Dim dr As clsDbCalendar.clsDrCalendar = Nothing
			Try
				' The lookup is by CalendarID, and a missing ID returns Nothing rather than
				' throwing.
				Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar] WHERE [CalendarID] = @CalendarID"

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					scCommand.Parameters.AddWithValue("@CalendarID", intCalendarID)
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						Using dt As New clsDbCalendar.clsDtCalendar
							sdaAdapter.Fill(dt)
							If dt.Rows.Count > 0 Then
								dr = CType(dt.Rows(0), clsDbCalendar.clsDrCalendar)
							End If
						End Using
					End Using
				End Using

			Catch rtaex As Threading.ThreadAbortException
				op.Exception(rtaex)
				Throw
			Catch ex As Exception
				op.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.GetDataRow: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try

			Return dr
		End Using
	End Function

#End Region

#Region " Methods - GetDataTable() "

	''' <summary>Retrieves the record from the data base and stores it in a typed data table.</summary>
	''' <returns>A type data table.</returns>
	''' <remarks></remarks>
	Friend Shared Function GetDataTable(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As clsDbCalendar.clsDtCalendar
		Using op As New modPerformance.TraceObject
			Dim dt As clsDbCalendar.clsDtCalendar
			Try
				' There is no filter, so the table holds every row of [Calendar].
				Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						dt = New clsDbCalendar.clsDtCalendar
						' The table is created here and handed to the caller, which then owns it.
						sdaAdapter.Fill(dt)
					End Using
				End Using

			Catch rtaex As Threading.ThreadAbortException
				op.Exception(rtaex)
				Throw
			Catch ex As Exception
				op.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.GetDataTable: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try

			' No rows gives an empty table, never Nothing, because every failure path throws.
			Return dt
		End Using
	End Function

	''' <summary>Retrieves the record from the data base and stores it in a typed data table.</summary>
	''' <returns>A type data table.</returns>
	''' <remarks></remarks>
	Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction) As clsDbCalendar.clsDtCalendar
		Using op As New modPerformance.TraceObject
			Dim dt As clsDbCalendar.clsDtCalendar
			Try
				' strOrderBy is appended as given and must be a valid ORDER BY list such as
				' "[CalendarDate]".
				Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

				Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
					scCommand.CommandTimeout = 60
					Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
						dt = New clsDbCalendar.clsDtCalendar
						sdaAdapter.Fill(dt)
					End Using
				End Using

			Catch rtaex As Threading.ThreadAbortException
				op.Exception(rtaex)
				Throw
			Catch ex As Exception
				op.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.GetDataTable: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try

			Return dt
		End Using
	End Function

#End Region

End Class

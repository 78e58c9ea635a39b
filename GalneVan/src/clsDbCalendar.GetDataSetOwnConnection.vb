' Reads rows from the Calendar table through SqlClient and returns them in new strongly typed
' clsDtCalendar or clsDsCalendar containers. Every method builds a SELECT of the same four columns
' and adds one of three filters: a fixed CalendarID filter, a WHERE clause generated from
' caller-supplied SqlParameter names, or none. The Sort variants also append an ORDER BY. Each
' call opens its own connection from the shared g_strConnectionString, runs the command with a
' 60-second timeout and fills the result, so the methods keep no state between calls and need no
' call order. Errors are passed to the TraceObject's Exception method and rethrown, wrapped in
' ApplicationException except for thread aborts.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbCalendar

#Region " GetDataTableLike "
	''' <summary>Gets a Strongly Typed DataTable for the "Calendar" table.</summary>
	''' <param name="aspParams">These parameters should map all columns requiring a Like operator.  Parameter names must be equal to column names, prefixed with a leading '@'</param>
	Friend Shared Function GetDataTableLike(ParamArray aspParams() As SqlParameter) As clsDtCalendar
		' Builds one WHERE term per parameter from its name and value type, runs the query and
		' returns the rows in a new typed DataTable. With an empty parameter array the statement
		' has no WHERE and returns every Calendar row.
		Using tmr As New TraceObject
			Dim dtReturn As clsDtCalendar
			Try
				Dim aspWhere As New List(Of String)
				Dim strSql As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"
				For Each spParam As SqlParameter In aspParams
					' This exception is thrown inside the Try, so the caller receives it wrapped
					' by the generic Catch below, with the table error prefix and this message as
					' InnerException.
					If spParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' The value's type picks the operator: a String gets LIKE, so the caller can
					' put wildcards such as % or _ in it, and anything else gets =. Example: @Name
					' = "New%" and @IsPublicHoliday = True give [Name] LIKE @Name AND
					' [IsPublicHoliday] = @IsPublicHoliday.
					If TypeOf spParam.Value Is String Then
						' The column name is the parameter name with '@' trimmed from both ends.
						' The name must therefore match a Calendar column exactly, or the server
						' rejects the statement.
						aspWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aspWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				' Terms are joined with AND, so each extra parameter narrows the result.
				If aspWhere.Count > 0 Then strSql &= " WHERE " & Join(aspWhere.ToArray, " AND ")

				' Each call opens and disposes its own connection, so calls share no connection or
				' transaction.
				Using conDb As New SqlConnection(g_strConnectionString)
					conDb.Open()
					Using cmdDb As New SqlCommand(strSql, conDb)
						' Sixty seconds, double the SqlCommand default of 30.
						cmdDb.CommandTimeout = 60
						' The same SqlParameter objects that named the WHERE terms are attached
						' here, so the names in the text and in the collection always agree. A
						' SqlParameter can belong to only one command's collection at a time, so
						' callers should pass new parameter objects on each call.
						cmdDb.Parameters.AddRange(aspParams)

						Using adpDb As New SqlDataAdapter(cmdDb)
							dtReturn = New clsDtCalendar()

							adpDb.Fill(dtReturn)
						End Using
					End Using
					' This explicit Close runs only on the success path. The enclosing Using still
					' disposes the connection when an exception skips this line.
					conDb.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				' All other failures, including SQL errors and the parameter-name check above, are
				' wrapped here. Each DataTable overload in this file uses the GetDataTable prefix
				' in the message.
				Throw New ApplicationException("clsDbCalendar.GetDataTable: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
			' Each Catch rethrows, so this line is reached only after Fill has completed.
			Return dtReturn
		End Using
	End Function
	''' <summary>Gets a Strongly Typed DataTable for the "Calendar" table.</summary>
	''' <param name="aspParams">These parameters should map all columns requiring a Like operator.  Parameter names must be equal to column names, prefixed with a leading '@'</param>
	Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtCalendar
		' Uses the same filter building as GetDataTableLike, then adds an ORDER BY suffix after
		' any WHERE clause.
		Using tmr As New TraceObject
			Dim dtReturn As clsDtCalendar
			Try
				Dim aspWhere As New List(Of String)
				Dim strSql As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"
				For Each spParam As SqlParameter In aspParams
					If spParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					If TypeOf spParam.Value Is String Then
						aspWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aspWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If aspWhere.Count > 0 Then
					strSql &= " WHERE " & Join(aspWhere.ToArray, " AND ")
				End If
				' strOrderBy is appended verbatim after any WHERE clause, so it must be a complete
				' ORDER BY list such as "[CalendarDate] DESC, [Name]".
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				' From here the steps match GetDataTableLike: its own connection, a 60-second
				' timeout, the caller's parameters attached, and a new typed table filled.
				Using conDb As New SqlConnection(g_strConnectionString)
					conDb.Open()
					Using cmdDb As New SqlCommand(strSql, conDb)
						cmdDb.CommandTimeout = 60
						cmdDb.Parameters.AddRange(aspParams)

						Using adpDb As New SqlDataAdapter(cmdDb)
							dtReturn = New clsDtCalendar()

							adpDb.Fill(dtReturn)
						End Using
					End Using
					conDb.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.GetDataTable: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
			Return dtReturn
		End Using
	End Function
#End Region

#Region " GetDataTable "
	''' <summary>Gets a Strongly Typed DataTable for the "Calendar" table.</summary>
	Friend Shared Function GetDataTable(intCalendarID As Integer) As clsDtCalendar
		' Looks up by CalendarID alone. An ID that is not present gives an empty DataTable, not
		' Nothing.
		Using tmr As New TraceObject
			Dim dtReturn As clsDtCalendar
			Try
				Dim strSql As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar] WHERE [CalendarID] = @CalendarID"
				Using conDb As New SqlConnection(g_strConnectionString)
					conDb.Open()
					Using cmdDb As New SqlCommand(strSql, conDb)
						cmdDb.CommandTimeout = 60
						' AddWithValue infers the SQL type from the Integer argument, so the
						' parameter is sent as int.
						cmdDb.Parameters.AddWithValue("@CalendarID", intCalendarID)

						Using adpDb As New SqlDataAdapter(cmdDb)
							dtReturn = New clsDtCalendar()
							adpDb.Fill(dtReturn)
						End Using
					End Using
					conDb.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.GetDataTable: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
			Return dtReturn
		End Using
	End Function
	''' <summary>Gets a Strongly Typed DataTable for the "Calendar" table.</summary>
	Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, intCalendarID As Integer) As clsDtCalendar
		' Performs the CalendarID lookup of GetDataTable with an ORDER BY suffix added.
		Using tmr As New TraceObject
			Dim dtReturn As clsDtCalendar
			Try
				' When strOrderBy is Nothing or empty, the clause becomes ORDER BY (SELECT NULL),
				' which keeps the statement valid but imposes no particular order. Any other text
				' is inserted as given, so "[CalendarDate] DESC" yields ... ORDER BY
				' [CalendarDate] DESC.
				Dim strSql As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar] WHERE [CalendarID] = @CalendarID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using conDb As New SqlConnection(g_strConnectionString)
					conDb.Open()
					Using cmdDb As New SqlCommand(strSql, conDb)
						cmdDb.CommandTimeout = 60
						cmdDb.Parameters.AddWithValue("@CalendarID", intCalendarID)

						Using adpDb As New SqlDataAdapter(cmdDb)
							dtReturn = New clsDtCalendar()
							adpDb.Fill(dtReturn)
						End Using
					End Using
					conDb.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.GetDataTable: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
			Return dtReturn
		End Using
	End Function
#End Region

#Region " GetDataSet "
	''' <summary>Gets a Strongly Typed DataSet for the "Calendar" table.</summary>
	Friend Shared Function GetDataSet() As clsDsCalendar
		' Returns the whole table, unfiltered and unsorted, in a new typed DataSet.
		Using tmr As New TraceObject
			Dim dsReturn As clsDsCalendar
			Try
				Dim strSql As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"
				Using conDb As New SqlConnection(g_strConnectionString)
					conDb.Open()
					Using cmdDb As New SqlCommand(strSql, conDb)
						cmdDb.CommandTimeout = 60

						Using adpDb As New SqlDataAdapter(cmdDb)
							dsReturn = New clsDsCalendar
							' Rows go into the DataSet table named "Calendar", which Fill creates
							' if the DataSet has no table of that name. Without the name, Fill
							' would use a table called "Table".
							adpDb.Fill(dsReturn, "Calendar")
						End Using
					End Using
					conDb.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				' DataSet overloads use the GetDataSet prefix in the wrapped message.
				Throw New ApplicationException("clsDbCalendar.GetDataSet: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
			Return dsReturn
		End Using
	End Function
	''' <summary>Gets a Strongly Typed DataSet for the "Calendar" table.</summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsCalendar
		' Returns an unfiltered DataSet, using the same empty-string rule for ORDER BY as
		' GetDataTableSort.
		Using tmr As New TraceObject
			Dim dsReturn As clsDsCalendar
			Try
				Dim strSql As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using conDb As New SqlConnection(g_strConnectionString)
					conDb.Open()
					Using cmdDb As New SqlCommand(strSql, conDb)
						cmdDb.CommandTimeout = 60

						Using adpDb As New SqlDataAdapter(cmdDb)
							dsReturn = New clsDsCalendar
							adpDb.Fill(dsReturn, "Calendar")
						End Using
					End Using
					conDb.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.GetDataSet: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
			Return dsReturn
		End Using
	End Function

	''' <summary>Gets a Strongly Typed DataSet for the "Calendar" table.</summary>
	''' <param name="aspParams">Multiple params can be provided in format @ParamName</param>
	Friend Shared Function GetDataSet(ParamArray aspParams() As SqlParameter) As clsDsCalendar
		' Unlike the Like variants, every parameter becomes an equality term whatever its value
		' type. A String value is therefore matched exactly, and % or _ in it are literal
		' characters.
		Using tmr As New TraceObject
			Dim dsReturn As clsDsCalendar
			Try
				Dim aspWhere As New List(Of String)
				Dim strSql As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"
				For Each spParam As SqlParameter In aspParams
					If spParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' Example: @CalendarDate and @IsPublicHoliday give WHERE [CalendarDate] =
					' @CalendarDate AND [IsPublicHoliday] = @IsPublicHoliday.
					aspWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If aspWhere.Count > 0 Then
					strSql &= " WHERE " & Join(aspWhere.ToArray, " AND ")
				End If

				Using conDb As New SqlConnection(g_strConnectionString)
					conDb.Open()
					Using cmdDb As New SqlCommand(strSql, conDb)
						cmdDb.CommandTimeout = 60
						' SqlClient sends no value for a parameter whose Value is Nothing, and
						' execution then fails. Use DBNull.Value to send NULL.
						cmdDb.Parameters.AddRange(aspParams)

						Using adpDb As New SqlDataAdapter(cmdDb)
							dsReturn = New clsDsCalendar
							adpDb.Fill(dsReturn, "Calendar")
						End Using
					End Using
					conDb.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.GetDataSet: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
			Return dsReturn
		End Using
	End Function

	''' <summary>Gets a Strongly Typed DataSet for the "Calendar" table.</summary>
	''' <param name="aspParams">Multiple params can be provided in format @ParamName</param>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsCalendar
		' Applies the equality filter of the parameter overload of GetDataSet, then the ORDER BY
		' rule of the Sort variants.
		Using tmr As New TraceObject
			Dim dsReturn As clsDsCalendar
			Try
				Dim aspWhere As New List(Of String)
				Dim strSql As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"
				For Each spParam As SqlParameter In aspParams
					If spParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					aspWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				If aspWhere.Count > 0 Then
					strSql &= " WHERE " & Join(aspWhere.ToArray, " AND ")
				End If
				' This is appended last because ORDER BY must follow the WHERE clause in the
				' statement.
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using conDb As New SqlConnection(g_strConnectionString)
					conDb.Open()
					Using cmdDb As New SqlCommand(strSql, conDb)
						cmdDb.CommandTimeout = 60
						cmdDb.Parameters.AddRange(aspParams)

						Using adpDb As New SqlDataAdapter(cmdDb)
							dsReturn = New clsDsCalendar
							adpDb.Fill(dsReturn, "Calendar")
						End Using
					End Using
					conDb.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.GetDataSet: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
			Return dsReturn
		End Using
	End Function

	''' <summary>Gets a Strongly Typed DataSet for the "Calendar" table.</summary>
	''' <param name="aspParams">These parameters should map all columns requiring a Like operator.  Parameter names must be equal to column names, prefixed with a leading '@'</param>
	Friend Shared Function GetDataSetLike(ParamArray aspParams() As SqlParameter) As clsDsCalendar
		' The DataSet counterpart of GetDataTableLike: String values use LIKE and all other values
		' use =, and the rows land in the "Calendar" table of a new typed DataSet.
		Using tmr As New TraceObject
			Dim dsReturn As clsDsCalendar
			Try
				Dim aspWhere As New List(Of String)
				Dim strSql As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"
				For Each spParam As SqlParameter In aspParams
					If spParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					' TypeOf ... Is String is False for Nothing and DBNull.Value, so those values
					' take the = branch.
					If TypeOf spParam.Value Is String Then
						aspWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aspWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If aspWhere.Count > 0 Then strSql &= " WHERE " & Join(aspWhere.ToArray, " AND ")

				Using conDb As New SqlConnection(g_strConnectionString)
					conDb.Open()
					Using cmdDb As New SqlCommand(strSql, conDb)
						cmdDb.CommandTimeout = 60
						cmdDb.Parameters.AddRange(aspParams)

						Using adpDb As New SqlDataAdapter(cmdDb)
							dsReturn = New clsDsCalendar
							adpDb.Fill(dsReturn, "Calendar")
						End Using
					End Using
					conDb.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.GetDataSet: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
			Return dsReturn
		End Using
	End Function

	''' <summary>Gets a Strongly Typed DataSet for the "Calendar" table.</summary>
	''' <param name="aspParams">These parameters should map all columns requiring a Like operator.  Parameter names must be equal to column names, prefixed with a leading '@'</param>
	Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsCalendar
		' Combines LIKE filtering with ordering. Only the ORDER BY suffix differs from
		' GetDataSetLike.
		Using tmr As New TraceObject
			Dim dsReturn As clsDsCalendar
			Try
				Dim aspWhere As New List(Of String)
				Dim strSql As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"
				For Each spParam As SqlParameter In aspParams
					If spParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					If TypeOf spParam.Value Is String Then
						aspWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
					Else
						aspWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
					End If
				Next
				If aspWhere.Count > 0 Then
					strSql &= " WHERE " & Join(aspWhere.ToArray, " AND ")
				End If
				' strOrderBy is appended verbatim.
				strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using conDb As New SqlConnection(g_strConnectionString)
					conDb.Open()
					Using cmdDb As New SqlCommand(strSql, conDb)
						cmdDb.CommandTimeout = 60
						cmdDb.Parameters.AddRange(aspParams)

						Using adpDb As New SqlDataAdapter(cmdDb)
							dsReturn = New clsDsCalendar
							adpDb.Fill(dsReturn, "Calendar")
						End Using
					End Using
					conDb.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.GetDataSet: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
			Return dsReturn
		End Using
	End Function

	''' <summary>Gets a Strongly Typed DataSet for the "Calendar" table.</summary>
	Friend Shared Function GetDataSet(intCalendarID As Integer) As clsDsCalendar
		' Filters on CalendarID only and fills the Calendar table of a new DataSet. An absent ID
		' gives an empty table, not Nothing.
		Using tmr As New TraceObject
			Dim dsReturn As clsDsCalendar
			Try
				Dim strSql As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar] WHERE [CalendarID] = @CalendarID"
				Using conDb As New SqlConnection(g_strConnectionString)
					conDb.Open()
					Using cmdDb As New SqlCommand(strSql, conDb)
						cmdDb.CommandTimeout = 60
						cmdDb.Parameters.AddWithValue("@CalendarID", intCalendarID)

						Using adpDb As New SqlDataAdapter(cmdDb)
							dsReturn = New clsDsCalendar
							adpDb.Fill(dsReturn, "Calendar")
						End Using
					End Using
					conDb.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.GetDataSet: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
			Return dsReturn
		End Using
	End Function
	''' <summary>Gets a Strongly Typed DataSet for the "Calendar" table.</summary>
	Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, intCalendarID As Integer) As clsDsCalendar
		' Performs the ID lookup with the Sort suffix: an empty or Nothing strOrderBy produces
		' ORDER BY (SELECT NULL), and any other text is used as it stands.
		Using tmr As New TraceObject
			Dim dsReturn As clsDsCalendar
			Try
				Dim strSql As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar] WHERE [CalendarID] = @CalendarID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
				Using conDb As New SqlConnection(g_strConnectionString)
					conDb.Open()
					Using cmdDb As New SqlCommand(strSql, conDb)
						cmdDb.CommandTimeout = 60
						cmdDb.Parameters.AddWithValue("@CalendarID", intCalendarID)

						Using adpDb As New SqlDataAdapter(cmdDb)
							dsReturn = New clsDsCalendar
							adpDb.Fill(dsReturn, "Calendar")
						End Using
					End Using
					conDb.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.GetDataSet: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
			Return dsReturn
		End Using
	End Function
#End Region

#Region " GetRecord "
	''' <summary>Gets a Strongly Typed DataSet for the "Calendar" table.</summary>
	Friend Shared Function GetRecord(intCalendarID As Integer) As clsDsCalendar
		' Runs the same query and returns the same result as GetDataSet(intCalendarID). Only the
		' wrapped error prefix differs, naming GetRecord.
		Using tmr As New TraceObject
			Dim dsReturn As clsDsCalendar
			Try
				Dim strSql As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar] WHERE [CalendarID] = @CalendarID"
				Using conDb As New SqlConnection(g_strConnectionString)
					conDb.Open()
					Using cmdDb As New SqlCommand(strSql, conDb)
						cmdDb.CommandTimeout = 60
						cmdDb.Parameters.AddWithValue("@CalendarID", intCalendarID)

						Using adpDb As New SqlDataAdapter(cmdDb)
							dsReturn = New clsDsCalendar
							adpDb.Fill(dsReturn, "Calendar")
						End Using
					End Using
					conDb.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.GetRecord: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
			Return dsReturn
		End Using
	End Function
	''' <summary>Gets a Strongly Typed DataSet for the "Calendar" table.</summary>
	Friend Shared Function GetRecord(ParamArray aspParams() As SqlParameter) As clsDsCalendar
		' Applies an equality filter for every parameter, as in the parameter overload of
		' GetDataSet. An empty array leaves out the WHERE, so the DataSet then holds every
		' Calendar row.
		Using tmr As New TraceObject
			Dim dsReturn As clsDsCalendar
			Try
				Dim aspWhere As New List(Of String)
				Dim strSql As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"
				For Each spParam As SqlParameter In aspParams
					If spParam.ParameterName.StartsWith("@") = False Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
					End If
					aspWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
				Next
				' Example: @CalendarID = 7 gives SELECT ... FROM [Calendar] WHERE [CalendarID] =
				' @CalendarID, with 7 sent as the parameter value.
				If aspWhere.Count > 0 Then strSql &= " WHERE " & Join(aspWhere.ToArray, " AND ")

				Using conDb As New SqlConnection(g_strConnectionString)
					conDb.Open()
					Using cmdDb As New SqlCommand(strSql, conDb)
						cmdDb.CommandTimeout = 60
						cmdDb.Parameters.AddRange(aspParams)

						Using adpDb As New SqlDataAdapter(cmdDb)
							dsReturn = New clsDsCalendar
							adpDb.Fill(dsReturn, "Calendar")
						End Using
					End Using
					conDb.Close()
				End Using
			Catch ex As System.Threading.ThreadAbortException
				tmr.Exception(ex)
				Throw
			Catch ex As Exception
				tmr.Exception(ex)
				' The message prefix is GetRecord for both GetRecord overloads, so callers can
				' tell these failures from GetDataSet failures by the message text.
				Throw New ApplicationException("clsDbCalendar.GetRecord: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
			Return dsReturn
		End Using
	End Function
#End Region

End Class

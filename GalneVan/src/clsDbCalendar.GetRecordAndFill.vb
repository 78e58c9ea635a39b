' Reads rows of the Calendar table into DataSets through a family of shared methods that differ in
' where the connection comes from, how the WHERE clause is built and whether an ORDER BY is added.
' The parameter-based variants turn each SqlParameter name into a column test joined with AND, so
' the caller's parameter names decide both which columns are filtered and which values are bound.
' Methods without a connection argument open their own connection from g_strConnectionString,
' while the others run on the caller's connection, and GetRecord and GetRecordLike also run on the
' caller's transaction. Every sort text passes through CheckOrderBy before it is appended.
' Failures are traced and then rethrown wrapped in an ApplicationException, except thread aborts,
' which are rethrown unchanged.
Option Strict On
Option Explicit On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbCalendar

	' -----------------------------------------------------------------------------------------------------------------
	' GetRecord
	' Date: 9/9/2021
	' Description: Retrieves data from the "Calendar" using supplied parameters.
	Friend Shared Function GetRecord(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsCalendar
		' The trace object wraps the whole body, so its Exception call in each Catch runs before
		' the error leaves the method, and the object is disposed whether the query succeeds or
		' fails.
		Using otTrace As New modPerformance.TraceObject
			Try

				Dim strCommand As String
				Dim aspTmpParam As SqlClient.SqlParameter
				Dim strList As New List(Of String)
				Dim dsData As clsDsCalendar

				' Every query in this class selects the same four columns, so a column added here
				' must also be added to each of the other query strings.
				strCommand = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

				' An empty parameter array skips the loop and leaves the command without a WHERE
				' clause, so every row of the table is returned.
				For Each aspTmpParam In aspParams
					' A name without a leading '@' is rejected before any SQL runs; that exception
					' is caught below and wrapped like any other failure.
					If Not aspTmpParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspTmpParam.ParameterName)
					End If
					' Trim strips every '@' from both ends to get the column name, so each
					' parameter must be named after a column: '@CalendarDate' yields
					' '[CalendarDate] = @CalendarDate'.
					strList.Add("[" & aspTmpParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspTmpParam.ParameterName)
				Next
				If strList.Count > 0 Then
					' With '@CalendarDate' and '@IsPublicHoliday' the text becomes '... FROM
					' [Calendar] WHERE [CalendarDate] = @CalendarDate AND [IsPublicHoliday] =
					' @IsPublicHoliday'.
					strCommand &= " WHERE " & Join(strList.ToArray, " AND ")
				End If

				' Passing the caller's transaction enlists the command in it; the library refuses
				' to run a command on a connection with a pending local transaction unless that
				' transaction is set, and Nothing is accepted when no transaction is open.
				Using cmCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
					' Sixty seconds, which is double the library's default of thirty.
					cmCommand.CommandTimeout = 60
					' The caller's parameter objects are attached directly, and the library lets a
					' parameter belong to only one collection at a time, so the same instances
					' cannot be added to another command while this collection still holds them.
					cmCommand.Parameters.AddRange(aspParams)
					Using daAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cmCommand)
						' A new typed DataSet is created on each call, so its rows never mix with
						' those from earlier reads.
						dsData = New clsDsCalendar
						' Fill opens the caller's connection if it is closed and closes it again
						' afterwards; a connection that is already open is left open.
						daAdapter.Fill(dsData, "Calendar")
					End Using
				End Using
				Return dsData
			Catch ThreadAbort As Threading.ThreadAbortException
				otTrace.Exception(ThreadAbort)
				Throw
			Catch ex As Exception
				otTrace.Exception(ex)
				' The original exception is kept as the inner exception and its message is
				' appended, so callers see both the context and the cause.
				Throw New ApplicationException("clsDbCalendar.GetRecord: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	' -----------------------------------------------------------------------------------------------------------------
	' GetRecordLike
	' Date: 9/9/2021
	' Description: Retrieves data from the "Calendar" using supplied parameters with the LIKE operator instead of the = operator.
	Friend Shared Function GetRecordLike(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsCalendar
		Using otTrace As New modPerformance.TraceObject
			Try

				Dim strCommand As String
				Dim aspTmpParam As SqlClient.SqlParameter
				Dim strList As New List(Of String)
				Dim dsData As clsDsCalendar

				strCommand = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

				For Each aspTmpParam In aspParams
					If Not aspTmpParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspTmpParam.ParameterName)
					End If
					' Only values whose runtime type is String get LIKE, so the caller puts any
					' wildcards in the value itself: '@Name' set to 'New%' gives '[Name] LIKE
					' @Name'. Integers, dates, booleans, DBNull and Nothing all fall through to
					' '='.
					If TypeOf (aspTmpParam.Value) Is String Then
						strList.Add("[" & aspTmpParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspTmpParam.ParameterName)
					Else
						strList.Add("[" & aspTmpParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspTmpParam.ParameterName)
					End If
				Next
				If strList.Count > 0 Then
					' Mixed parameters such as '@Name' set to '%Day' and '@IsPublicHoliday' set to
					' True give 'WHERE [Name] LIKE @Name AND [IsPublicHoliday] =
					' @IsPublicHoliday'.
					strCommand &= " WHERE " & Join(strList.ToArray, " AND ")
				End If

				Using cmCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strCommand, scConnection, stTransaction)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddRange(aspParams)
					Using daAdapter As SqlClient.SqlDataAdapter = New SqlClient.SqlDataAdapter(cmCommand)
						dsData = New clsDsCalendar
						daAdapter.Fill(dsData, "Calendar")
					End Using
				End Using
				Return dsData
			Catch ThreadAbort As Threading.ThreadAbortException
				otTrace.Exception(ThreadAbort)
				Throw
			Catch ex As Exception
				otTrace.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.GetRecord: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
		End Using
	End Function

	' -----------------------------------------------------------------------------------------------------------------
	' Fill (Internal version)
	' Updated: 9/9/2021
	' Description: Sets the "Calendar" Data in the specified DataSet using supplied parameters.
	Friend Shared Sub Fill(dsDataSet As DataSet)
		Using otTrace As New modPerformance.TraceObject
			Try

				Dim strCommand As String

				strCommand = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

				' This overload owns its connection: it is created from g_strConnectionString,
				' opened and disposed within the call, so no transaction of the caller applies.
				Using cnConnection As New SqlClient.SqlConnection(g_strConnectionString)
					cnConnection.Open()
					Using cmCommand As New SqlClient.SqlCommand(strCommand, cnConnection)
						cmCommand.CommandTimeout = 60
						Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
							' Rows go into the table named Calendar in the caller's DataSet, which
							' is created if absent; on repeated calls rows are appended, or
							' refreshed by key where the table has a primary key.
							daAdapter.Fill(dsDataSet, "Calendar")
						End Using
					End Using
					cnConnection.Close()
				End Using
			Catch ThreadAbort As Threading.ThreadAbortException
				otTrace.Exception(ThreadAbort)
				Throw
			Catch ex As Exception
				otTrace.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.Fill: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' This is the same as the unfiltered Fill but sorted; a sort text rejected by CheckOrderBy
	''' raises inside the Try and is wrapped like any other error.
	''' </summary>
	Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String)
		Using otTrace As New modPerformance.TraceObject
			Try

				Dim strCommand As String

				' With 'CalendarDate DESC' the query ends in 'ORDER BY CalendarDate DESC'.
				strCommand = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar] ORDER BY " & CheckOrderBy(strOrderBy)

				Using cnConnection As New SqlClient.SqlConnection(g_strConnectionString)
					cnConnection.Open()
					Using cmCommand As New SqlClient.SqlCommand(strCommand, cnConnection)
						cmCommand.CommandTimeout = 60
						Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
							daAdapter.Fill(dsDataSet, "Calendar")
						End Using
					End Using
					cnConnection.Close()
				End Using
			Catch ThreadAbort As Threading.ThreadAbortException
				otTrace.Exception(ThreadAbort)
				Throw
			Catch ex As Exception
				otTrace.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.Fill: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	' -----------------------------------------------------------------------------------------------------------------
	' Fill
	' Updated: 9/9/2021
	' Description: Sets the "Calendar" Data in the specified DataSet using supplied parameters.
	Friend Shared Sub Fill(dsDataSet As DataSet, ParamArray aspParams() As SqlClient.SqlParameter)
		Using otTrace As New modPerformance.TraceObject
			Try

				Dim strCommand As String
				Dim aspTmpParam As SqlClient.SqlParameter
				Dim strList As New List(Of String)

				strCommand = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

				' The WHERE text uses only the parameter names; the values travel separately
				' through the Parameters collection that is filled below.
				For Each aspTmpParam In aspParams
					If Not aspTmpParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspTmpParam.ParameterName)
					End If
					strList.Add("[" & aspTmpParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspTmpParam.ParameterName)
				Next
				If strList.Count > 0 Then
					strCommand &= " WHERE " & Join(strList.ToArray, " AND ")
				End If

				' Like the other overloads without a connection argument, this opens a new
				' connection for each call, so every call is a separate round trip.
				Using cnConnection As New SqlClient.SqlConnection(g_strConnectionString)
					cnConnection.Open()
					Using cmCommand As New SqlClient.SqlCommand(strCommand, cnConnection)
						cmCommand.CommandTimeout = 60
						cmCommand.Parameters.AddRange(aspParams)
						Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
							daAdapter.Fill(dsDataSet, "Calendar")
						End Using
					End Using
					cnConnection.Close()
				End Using
			Catch ThreadAbort As Threading.ThreadAbortException
				otTrace.Exception(ThreadAbort)
				Throw
			Catch ex As Exception
				otTrace.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.Fill: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Filters in the same way as Fill with parameters, then adds the validated sort.
	''' </summary>
	Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, ParamArray aspParams() As SqlClient.SqlParameter)
		Using otTrace As New modPerformance.TraceObject
			Try

				Dim strCommand As String
				Dim aspTmpParam As SqlClient.SqlParameter
				Dim strList As New List(Of String)

				strCommand = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

				For Each aspTmpParam In aspParams
					If Not aspTmpParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspTmpParam.ParameterName)
					End If
					strList.Add("[" & aspTmpParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspTmpParam.ParameterName)
				Next
				If strList.Count > 0 Then
					strCommand &= " WHERE " & Join(strList.ToArray, " AND ")
				End If
				' ORDER BY must follow the WHERE clause, so it is appended only after the filter
				' list is joined; with no parameters the text is just the SELECT followed by ORDER
				' BY.
				strCommand &= " ORDER BY " & CheckOrderBy(strOrderBy)

				Using cnConnection As New SqlClient.SqlConnection(g_strConnectionString)
					cnConnection.Open()
					Using cmCommand As New SqlClient.SqlCommand(strCommand, cnConnection)
						cmCommand.CommandTimeout = 60
						cmCommand.Parameters.AddRange(aspParams)
						Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
							daAdapter.Fill(dsDataSet, "Calendar")
						End Using
					End Using
					cnConnection.Close()
				End Using
			Catch ThreadAbort As Threading.ThreadAbortException
				otTrace.Exception(ThreadAbort)
				Throw
			Catch ex As Exception
				otTrace.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.Fill: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	' -----------------------------------------------------------------------------------------------------------------
	' FillLike
	' Updated: 9/9/2021
	' Description: Sets the "Calendar" Data in the specified DataSet using supplied parameters with LIKE operator instead of the = operator.
	Friend Shared Sub FillLike(dsDataSet As DataSet, ParamArray aspParams() As SqlClient.SqlParameter)
		Using otTrace As New modPerformance.TraceObject
			Try

				Dim strCommand As String
				Dim aspTmpParam As SqlClient.SqlParameter
				Dim strList As New List(Of String)

				strCommand = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

				For Each aspTmpParam In aspParams
					If Not aspTmpParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspTmpParam.ParameterName)
					End If
					' This is the same String test as in GetRecordLike: only the runtime type of
					' Value decides the operator, not the parameter's SqlDbType.
					If TypeOf (aspTmpParam.Value) Is String Then
						strList.Add("[" & aspTmpParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspTmpParam.ParameterName)
					Else
						strList.Add("[" & aspTmpParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspTmpParam.ParameterName)
					End If
				Next
				If strList.Count > 0 Then
					strCommand &= " WHERE " & Join(strList.ToArray, " AND ")
				End If

				Using cnConnection As New SqlClient.SqlConnection(g_strConnectionString)
					cnConnection.Open()
					Using cmCommand As New SqlClient.SqlCommand(strCommand, cnConnection)
						cmCommand.CommandTimeout = 60
						cmCommand.Parameters.AddRange(aspParams)
						Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
							daAdapter.Fill(dsDataSet, "Calendar")
						End Using
					End Using
					cnConnection.Close()
				End Using
			Catch ThreadAbort As Threading.ThreadAbortException
				otTrace.Exception(ThreadAbort)
				Throw
			Catch ex As Exception
				otTrace.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.Fill: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' Combines the LIKE filter of FillLike with the validated sort used by FillSort.
	''' </summary>
	Friend Shared Sub FillLikeSort(dsDataSet As DataSet, strOrderBy As String, ParamArray aspParams() As SqlClient.SqlParameter)
		Using otTrace As New modPerformance.TraceObject
			Try

				Dim strCommand As String
				Dim aspTmpParam As SqlClient.SqlParameter
				Dim strList As New List(Of String)

				strCommand = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

				For Each aspTmpParam In aspParams
					If Not aspTmpParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspTmpParam.ParameterName)
					End If
					If TypeOf (aspTmpParam.Value) Is String Then
						strList.Add("[" & aspTmpParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspTmpParam.ParameterName)
					Else
						strList.Add("[" & aspTmpParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspTmpParam.ParameterName)
					End If
				Next
				If strList.Count > 0 Then
					strCommand &= " WHERE " & Join(strList.ToArray, " AND ")
				End If
				' With '@Name' set to 'Easter%' and sort 'CalendarDate', the text becomes '...
				' WHERE [Name] LIKE @Name ORDER BY CalendarDate'.
				strCommand &= " ORDER BY " & CheckOrderBy(strOrderBy)

				Using cnConnection As New SqlClient.SqlConnection(g_strConnectionString)
					cnConnection.Open()
					Using cmCommand As New SqlClient.SqlCommand(strCommand, cnConnection)
						cmCommand.CommandTimeout = 60
						cmCommand.Parameters.AddRange(aspParams)
						Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
							daAdapter.Fill(dsDataSet, "Calendar")
						End Using
					End Using
					cnConnection.Close()
				End Using
			Catch ThreadAbort As Threading.ThreadAbortException
				otTrace.Exception(ThreadAbort)
				Throw
			Catch ex As Exception
				otTrace.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.Fill: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	' -----------------------------------------------------------------------------------------------------------------
	' Fill
	' Updated: 9/9/2021
	' Description: Sets the "Calendar" Data in the specified DataSet using the primary key.
	Friend Shared Sub Fill(dsDataSet As DataSet, intCalendarID As Integer)
		Using otTrace As New modPerformance.TraceObject
			Try

				Dim strCommand As String

				' The key filter is written directly into the text, so no mapping from parameter
				' names to columns is needed here.
				strCommand = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar] WHERE [CalendarID] = @CalendarID"

				Using cnConnection As New SqlClient.SqlConnection(g_strConnectionString)
					cnConnection.Open()
					Using cmCommand As New SqlClient.SqlCommand(strCommand, cnConnection)
						cmCommand.CommandTimeout = 60
						' AddWithValue infers the SQL type from the Integer argument, which gives
						' an int parameter.
						cmCommand.Parameters.AddWithValue("@CalendarID", intCalendarID)
						Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
							daAdapter.Fill(dsDataSet, "Calendar")
						End Using
					End Using
					cnConnection.Close()
				End Using
			Catch ThreadAbort As Threading.ThreadAbortException
				otTrace.Exception(ThreadAbort)
				Throw
			Catch ex As Exception
				otTrace.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.Fill: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' The sort is applied after the key filter, and the same CheckOrderBy rule applies as in the
	''' other sorted overloads.
	''' </summary>
	Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, intCalendarID As Integer)
		Using otTrace As New modPerformance.TraceObject
			Try

				Dim strCommand As String

				' With key 5 and sort 'Name', the text is '... WHERE [CalendarID] = @CalendarID
				' ORDER BY Name', and 5 is bound separately.
				strCommand = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar] WHERE [CalendarID] = @CalendarID ORDER BY " & CheckOrderBy(strOrderBy)

				Using cnConnection As New SqlClient.SqlConnection(g_strConnectionString)
					cnConnection.Open()
					Using cmCommand As New SqlClient.SqlCommand(strCommand, cnConnection)
						cmCommand.CommandTimeout = 60
						cmCommand.Parameters.AddWithValue("@CalendarID", intCalendarID)
						Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
							daAdapter.Fill(dsDataSet, "Calendar")
						End Using
					End Using
					cnConnection.Close()
				End Using
			Catch ThreadAbort As Threading.ThreadAbortException
				otTrace.Exception(ThreadAbort)
				Throw
			Catch ex As Exception
				otTrace.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.Fill: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

#Region " Connection "

	' -----------------------------------------------------------------------------------------------------------------
	' Fill
	' Updated: 9/9/2021
	' Description: Sets the "Calendar" Data in the specified DataSet using a specific connection
	Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlClient.SqlConnection)
		Using otTrace As New modPerformance.TraceObject
			Try

				Dim strCommand As String

				strCommand = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

				' The command runs on the caller's connection without a transaction; if that
				' connection has a pending local transaction, the library rejects the command.
				Using cmCommand As New SqlClient.SqlCommand(strCommand, scConnection)
					cmCommand.CommandTimeout = 60
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						' Fill opens the connection only if it is closed and then returns it to
						' closed, so an open connection stays open for the caller.
						daAdapter.Fill(dsDataSet, "Calendar")
					End Using
				End Using
			Catch ThreadAbort As Threading.ThreadAbortException
				otTrace.Exception(ThreadAbort)
				Throw
			Catch ex As Exception
				otTrace.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.Fill: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' This is the unfiltered sorted read on the caller's connection, with the same open or closed
	''' handling as the Fill above.
	''' </summary>
	Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlClient.SqlConnection)
		Using otTrace As New modPerformance.TraceObject
			Try

				Dim strCommand As String

				' The sort text is validated before the command is created, so an invalid sort
				' never reaches the caller's connection.
				strCommand = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar] ORDER BY " & CheckOrderBy(strOrderBy)

				Using cmCommand As New SqlClient.SqlCommand(strCommand, scConnection)
					cmCommand.CommandTimeout = 60
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						daAdapter.Fill(dsDataSet, "Calendar")
					End Using
				End Using
			Catch ThreadAbort As Threading.ThreadAbortException
				otTrace.Exception(ThreadAbort)
				Throw
			Catch ex As Exception
				otTrace.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.Fill: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	' -----------------------------------------------------------------------------------------------------------------
	' Fill
	' Updated: 9/9/2021
	' Description: Sets the "Calendar" Data in the specified DataSet using a specific connection and supplied parameters.
	Friend Shared Sub Fill(dsDataSet As DataSet, scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter)
		Using otTrace As New modPerformance.TraceObject
			Try

				Dim strCommand As String
				Dim aspTmpParam As SqlClient.SqlParameter
				Dim strList As New List(Of String)

				strCommand = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

				For Each aspTmpParam In aspParams
					If Not aspTmpParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspTmpParam.ParameterName)
					End If
					' The clause is built exactly as in the other equality overloads, so parameter
					' names must still match column names.
					strList.Add("[" & aspTmpParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspTmpParam.ParameterName)
				Next
				If strList.Count > 0 Then
					strCommand &= " WHERE " & Join(strList.ToArray, " AND ")
				End If

				Using cmCommand As New SqlClient.SqlCommand(strCommand, scConnection)
					cmCommand.CommandTimeout = 60
					' The parameters join this command's collection, and the caller's connection
					' state is handled by Fill as described above.
					cmCommand.Parameters.AddRange(aspParams)
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						daAdapter.Fill(dsDataSet, "Calendar")
					End Using
				End Using
			Catch ThreadAbort As Threading.ThreadAbortException
				otTrace.Exception(ThreadAbort)
				Throw
			Catch ex As Exception
				otTrace.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.Fill: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	''' <summary>
	''' This is the filtered and sorted read on the caller's connection, with the WHERE clause built
	''' first and the ORDER BY appended after it.
	''' </summary>
	Friend Shared Sub FillSort(dsDataSet As DataSet, strOrderBy As String, scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter)
		Using otTrace As New modPerformance.TraceObject
			Try

				Dim strCommand As String
				Dim aspTmpParam As SqlClient.SqlParameter
				Dim strList As New List(Of String)

				strCommand = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

				For Each aspTmpParam In aspParams
					If Not aspTmpParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspTmpParam.ParameterName)
					End If
					strList.Add("[" & aspTmpParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspTmpParam.ParameterName)
				Next
				If strList.Count > 0 Then
					strCommand &= " WHERE " & Join(strList.ToArray, " AND ")
				End If
				' If there are no parameters, the sort follows the FROM clause directly.
				strCommand &= " ORDER BY " & CheckOrderBy(strOrderBy)

				Using cmCommand As New SqlClient.SqlCommand(strCommand, scConnection)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddRange(aspParams)
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						daAdapter.Fill(dsDataSet, "Calendar")
					End Using
				End Using
			Catch ThreadAbort As Threading.ThreadAbortException
				otTrace.Exception(ThreadAbort)
				Throw
			Catch ex As Exception
				otTrace.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.Fill: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

	' -----------------------------------------------------------------------------------------------------------------
	' FillLike
	' Updated: 9/9/2021
	' Description: Sets the "Calendar" Data in the specified DataSet using a specific connection and supplied parameters with the LIKE operator instead of the = operator.
	Friend Shared Sub FillLike(dsDataSet As DataSet, scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter)
		Using otTrace As New modPerformance.TraceObject
			Try

				Dim strCommand As String
				Dim aspTmpParam As SqlClient.SqlParameter
				Dim strList As New List(Of String)

				strCommand = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

				For Each aspTmpParam In aspParams
					If Not aspTmpParam.ParameterName.StartsWith("@") Then
						Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspTmpParam.ParameterName)
					End If
					' This is the same choice between LIKE for String values and '=' for
					' everything else as in the other Like methods.
					If TypeOf aspTmpParam.Value Is String Then
						strList.Add("[" & aspTmpParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspTmpParam.ParameterName)
					Else
						strList.Add("[" & aspTmpParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspTmpParam.ParameterName)
					End If
				Next
				If strList.Count > 0 Then
					strCommand &= " WHERE " & Join(strList.ToArray, " AND ")
				End If

				' No transaction is passed here, unlike GetRecordLike, so the caller's connection
				' must not have a pending local transaction.
				Using cmCommand As New SqlClient.SqlCommand(strCommand, scConnection)
					cmCommand.CommandTimeout = 60
					cmCommand.Parameters.AddRange(aspParams)
					Using daAdapter As New SqlClient.SqlDataAdapter(cmCommand)
						daAdapter.Fill(dsDataSet, "Calendar")
					End Using
				End Using
			Catch ThreadAbort As Threading.ThreadAbortException
				otTrace.Exception(ThreadAbort)
				Throw
			Catch ex As Exception
				otTrace.Exception(ex)
				Throw New ApplicationException("clsDbCalendar.Fill: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
			End Try
		End Using
	End Sub

#End Region

	' Accepts only a list of the table's columns, each optionally followed by ASC or DESC.
	Private Shared Function CheckOrderBy(strOrderBy As String) As String
		' Each item is optional spaces, an optional 'Calendar.' or '[Calendar].' prefix, one of
		' the four column names with optional brackets, then an optional ASC or DESC; for example,
		' '[Calendar].[CalendarDate] desc, Name' matches because case is ignored.
		Const strColumn As String = "\s*(\[?Calendar\]?\.)?\[?(CalendarID|CalendarDate|Name|IsPublicHoliday)\]?(\s+(ASC|DESC))?\s*"
		' The pattern is anchored at both ends and items repeat only after a comma, so Nothing, an
		' empty string, a trailing comma or any extra word fails and throws.
		If strOrderBy Is Nothing OrElse Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^" & strColumn & "(," & strColumn & ")*$", Text.RegularExpressions.RegexOptions.IgnoreCase) Then
			Throw New ApplicationException("Invalid sort order: " & strOrderBy)
		End If
		' When the text passes, it is returned unchanged; the check rewrites nothing, so the
		' caller's spacing and case reach the query as given.
		Return strOrderBy
	End Function

End Class

Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbCalendar

    ''' <summary>
    ''' Column names cannot be sent as SQL parameters, so every caller-supplied name that reaches
    ''' SQL text in this class must first match this list. A column added to the Calendar table must
    ''' be added here as well, or filters and sorts on it throw "Unknown column".
    ''' </summary>
    Private Shared ReadOnly astrCalendarColumns() As String = {"CalendarID", "CalendarDate", "Name", "IsPublicHoliday"}

    ''' <summary>
    ''' Returns the column name if it is a column of the Calendar table
    ''' </summary>
    Private Shared Function CheckCalendarColumn(ByVal strColumn As String) As String
        ' The match ignores letter case. The name is returned as the caller wrote it, so
        ' "calendardate" is accepted and placed in the SQL in lower case.
        If Not astrCalendarColumns.Contains(strColumn, StringComparer.OrdinalIgnoreCase) Then
            Throw New ApplicationException("Unknown column: " & strColumn)
        End If
        Return strColumn
    End Function

    ''' <summary>
    ''' Returns the sort order if it only lists columns of the Calendar table, each optionally followed by ASC or DESC
    ''' </summary>
    Private Shared Function CheckCalendarOrderBy(ByVal strOrderBy As String) As String
        For Each strPart As String In Split(strOrderBy, ",")
            Dim astrTokens() As String = strPart.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            ' Each comma-separated part must be a column name on its own, or a column name
            ' followed by ASC or DESC in any letter case. Only spaces and tabs separate the two
            ' words.
            If astrTokens.Length < 1 OrElse astrTokens.Length > 2 OrElse (astrTokens.Length = 2 AndAlso Not {"ASC", "DESC"}.Contains(astrTokens(1), StringComparer.OrdinalIgnoreCase)) Then
                Throw New ApplicationException("Invalid sort order: " & strOrderBy)
            End If
            ' Square brackets are trimmed before the lookup, so bracketed names such as
            ' "[CalendarDate]" are accepted.
            CheckCalendarColumn(astrTokens(0).Trim("["c, "]"c))
        Next
        ' The original string is returned unchanged, so the text placed after ORDER BY is exactly
        ' what the caller passed, once every part has passed the checks above. An empty string
        ' splits into one empty part with no tokens and throws, so the sort overloads always need
        ' at least one column. For example, "CalendarDate DESC, [Name]" passes, while "Name," and
        ' "Name ASC DESC" throw.
        Return strOrderBy
    End Function

#Region "Get Datasets and/or DataTables"

    ''' <summary>
    ''' Returns a DataTable for Calendar table
    ''' </summary>
    ''' <param name="scConnection">SqlConnection</param>
    ''' <param name="stTransaction">SqlTransaction</param>
    ''' <param name="aspParams">Array of SqlParameter</param>
    ''' <returns>clsDtCalendar data table</returns>
    ''' <remarks>
    ''' This overload of this function will return a data table containing records which match the where criteria provided by the values of the aspParams() parameter.
    ''' ie. If you pass it (New SqlParameter("@CalendarID", 1235)), the returned data table will contain all records with a CalendarID = 1235
    ''' </remarks>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtCalendar
        Using trace As TraceObject = New TraceObject()
            Try
                Dim colParams As List(Of String) = New List(Of String)()
                Dim spParam As SqlParameter

                ' Fill maps result columns onto the DataTable's columns by name, so this select
                ' list and astrCalendarColumns must name the same columns.
                Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

                For Each spParam In aspParams
                    ' This check must run before the name is trimmed. Without it, a name such as
                    ' "Name" would still pass the column check, and the clause would read "[Name]
                    ' = Name", which compares the column with itself.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Each parameter becomes "[Column] = @Column", and all of them are joined with
                    ' AND. For example, @Name and @IsPublicHoliday give "WHERE [Name] = @Name AND
                    ' [IsPublicHoliday] = @IsPublicHoliday".
                    colParams.Add("[" & CheckCalendarColumn(spParam.ParameterName.Trim("@"c)) & "] = " & spParam.ParameterName)
                Next

                ' With no parameters there is no WHERE clause, and every row of the table is
                ' returned.
                If colParams.Count > 0 Then
                    strSQL += " WHERE " & Join(colParams.ToArray(), " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Sixty seconds, twice the SqlCommand default of 30, before the query is
                    ' abandoned with a timeout error that the catch below wraps.
                    scCommand.CommandTimeout = 60

                    ' AddRange attaches the caller's own SqlParameter objects to this command, and
                    ' ADO.NET lets a parameter belong to only one parameter collection at a time.
                    ' Pass new SqlParameter instances on each call rather than reusing ones given
                    ' to an earlier call.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        Dim dtCalendar As New clsDtCalendar()
                        ' Fill opens the connection if it is closed and closes it again
                        ' afterwards; a connection that is already open is left open. If the
                        ' connection has a pending local transaction, stTransaction must be that
                        ' transaction or the command fails. When no rows match, the result is an
                        ' empty table, not Nothing.
                        sdaDataAdapter.Fill(dtCalendar)
                        Return dtCalendar
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' ThreadAbortException is logged and rethrown as it is, rather than being wrapped
                ' like the other errors below.
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Every other failure, including an ApplicationException from the column or sort
                ' checks, is logged and wrapped with the original kept as InnerException. Callers
                ' therefore see ApplicationException for both bad input and database errors.
                Throw New ApplicationException("clsDbCalendar.GetDataTable: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a DataTable for Calendar table
    ''' </summary>
    ''' <param name="strOrderBy">Comma separated list of column in ascending or descending order</param>
    ''' <param name="scConnection">SqlConnection</param>
    ''' <param name="stTransaction">SqlTransaction</param>
    ''' <param name="aspParams">Array of SqlParameter</param>
    ''' <returns>clsDtCalendar data table</returns>
    ''' <remarks>
    ''' This overload of this function will return a data table containing records which match the where criteria provided by the values of the aspParams() parameter.
    ''' ie. If you pass it (New SqlParameter("@CalendarID", 1235)), the returned data table will contain all records with a CalendarID = 1235
    ''' </remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtCalendar
        Using trace As TraceObject = New TraceObject()
            Try
                Dim colParams As List(Of String) = New List(Of String)()
                Dim spParam As SqlParameter

                Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    colParams.Add("[" & CheckCalendarColumn(spParam.ParameterName.Trim("@"c)) & "] = " & spParam.ParameterName)
                Next

                If colParams.Count > 0 Then
                    strSQL += " WHERE " & Join(colParams.ToArray(), " AND ")
                End If

                ' ORDER BY must follow the optional WHERE clause. The sort text is checked inside
                ' the Try, so a bad sort order reaches the caller wrapped in the same way as a
                ' database error.
                strSQL += " ORDER BY " & CheckCalendarOrderBy(strOrderBy)

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' The same rule as in GetDataTable applies: the caller's SqlParameter objects
                    ' are attached to this command, so each call needs fresh instances.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        Dim dtCalendar As New clsDtCalendar()
                        sdaDataAdapter.Fill(dtCalendar)
                        Return dtCalendar
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCalendar.GetDataTable: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a DataTable for Calendar table
    ''' </summary>
    ''' <param name="scConnection">SqlConnection</param>
    ''' <param name="stTransaction">SqlTransaction</param>
    ''' <param name="aspParams">Array of SqlParameter</param>
    ''' <returns>clsDtCalendar data table</returns>
    ''' <remarks>
    ''' This overload of this function will return a data table containing records which match the wheres criteria provided by the values of the aspParams() parameter
    ''' </remarks>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtCalendar
        Using trace As TraceObject = New TraceObject()
            Try
                Dim colParams As List(Of String) = New List(Of String)()
                Dim spParam As SqlParameter

                Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Only String values are compared with LIKE, so the caller supplies any % or _
                    ' wildcards inside the value; "%Day" matches names ending in Day. Numbers,
                    ' dates, booleans and DBNull keep "=".
                    If TypeOf (spParam.Value) Is String Then
                        ' String values use LIKE, and the caller places any % or _ wildcards in
                        ' the value. Other value types keep "=".
                        colParams.Add("[" & CheckCalendarColumn(spParam.ParameterName.Trim("@"c)) & "] LIKE " & spParam.ParameterName)
                    Else
                        colParams.Add("[" & CheckCalendarColumn(spParam.ParameterName.Trim("@"c)) & "] = " & spParam.ParameterName)
                    End If
                Next

                If colParams.Count > 0 Then
                    strSQL += " WHERE " & Join(colParams.ToArray(), " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' The caller's SqlParameter objects are attached to this command, so each call
                    ' needs fresh instances.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        Dim dtCalendar As New clsDtCalendar()
                        sdaDataAdapter.Fill(dtCalendar)
                        Return dtCalendar
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCalendar.GetDataTable: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a DataTable for Calendar table
    ''' </summary>
    ''' <param name="strOrderBy">Comma separated list of column in ascending or descending order</param>
    ''' <param name="scConnection">SqlConnection</param>
    ''' <param name="stTransaction">SqlTransaction</param>
    ''' <param name="aspParams">Array of SqlParameter</param>
    ''' <returns>clsDtCalendar data table</returns>
    ''' <remarks>
    ''' This overload of this function will return a data table containing records which match the wheres criteria provided by the values of the aspParams() parameter
    ''' </remarks>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtCalendar
        Using trace As TraceObject = New TraceObject()
            Try
                Dim colParams As List(Of String) = New List(Of String)()
                Dim spParam As SqlParameter

                Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Only String values use LIKE, with any wildcards supplied in the value. Other
                    ' value types keep "=".
                    If TypeOf (spParam.Value) Is String Then
                        colParams.Add("[" & CheckCalendarColumn(spParam.ParameterName.Trim("@"c)) & "] LIKE " & spParam.ParameterName)
                    Else
                        colParams.Add("[" & CheckCalendarColumn(spParam.ParameterName.Trim("@"c)) & "] = " & spParam.ParameterName)
                    End If
                Next

                If colParams.Count > 0 Then
                    strSQL += " WHERE " & Join(colParams.ToArray(), " AND ")
                End If

                ' The sort order is checked inside the Try, so an invalid sort order is thrown
                ' back wrapped in ApplicationException.
                strSQL += " ORDER BY " & CheckCalendarOrderBy(strOrderBy)

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' The caller's SqlParameter objects are attached to this command, so each call
                    ' needs fresh instances.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        Dim dtCalendar As New clsDtCalendar()
                        sdaDataAdapter.Fill(dtCalendar)
                        Return dtCalendar
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCalendar.GetDataTable: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a DataTable for Calendar table
    ''' </summary>
    ''' <param name="scConnection">SqlConnection</param>
    ''' <param name="stTransaction">SqlTransaction</param>
    ''' <param name="intCalendarID">Int32</param>
    ''' <returns>clsDtCalendar data table</returns>
    ''' <remarks>
    ''' This overload of this function will return a data table containing records having CalendarID = intCalendarID
    ''' </remarks>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intCalendarID As Int32) As clsDtCalendar
        Using trace As TraceObject = New TraceObject()
            Try
                Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar] WHERE [CalendarID] = @CalendarID"

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' AddWithValue with an Int32 sends the id as an SQL int. An id with no row
                    ' yields an empty table rather than an error.
                    scCommand.Parameters.AddWithValue("@CalendarID", intCalendarID)

                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        Dim dtCalendar As New clsDtCalendar()
                        sdaDataAdapter.Fill(dtCalendar)
                        Return dtCalendar
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCalendar.GetDataTable: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a DataTable for Calendar table
    ''' </summary>
    ''' <param name="strOrderBy">Comma separated list of column in ascending or descending order</param>
    ''' <param name="scConnection">SqlConnection</param>
    ''' <param name="stTransaction">SqlTransaction</param>
    ''' <param name="intCalendarID">Int32</param>
    ''' <returns>clsDtCalendar data table</returns>
    ''' <remarks>
    ''' This overload of this function will return a data table containing records having CalendarID = intCalendarID
    ''' </remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intCalendarID As Int32) As clsDtCalendar
        Using trace As TraceObject = New TraceObject()
            Try
                ' The sort text is checked before the command is built, so an invalid sort order
                ' throws before any query runs.
                Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar] WHERE [CalendarID] = @CalendarID ORDER BY " & CheckCalendarOrderBy(strOrderBy)

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' An id with no row yields an empty table rather than an error.
                    scCommand.Parameters.AddWithValue("@CalendarID", intCalendarID)

                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        Dim dtCalendar As New clsDtCalendar()
                        sdaDataAdapter.Fill(dtCalendar)
                        Return dtCalendar
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCalendar.GetDataTable: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a DataSet for Calendar table
    ''' </summary>
    ''' <param name="scConnection">SqlConnection</param>
    ''' <param name="stTransaction">SqlTransaction</param>
    ''' <returns>clsDsCalendar dataset</returns>
    ''' <remarks>
    ''' This overload of this function will return a dataset containing every record in the database table.
    ''' </remarks>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsCalendar
        Using trace As TraceObject = New TraceObject()
            Try
                Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        Dim dsCalendar As New clsDsCalendar()
                        ' Rows go into the dataset table named "Calendar". If the dataset holds no
                        ' table by that name, Fill creates one, so this name must match the table
                        ' the rows are read from.
                        sdaDataAdapter.Fill(dsCalendar, "Calendar")
                        Return dsCalendar
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCalendar.GetDataSet: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a DataSet for Calendar table
    ''' </summary>
    ''' <param name="strOrderBy">Comma separated list of column in ascending or descending order</param>
    ''' <param name="scConnection">SqlConnection</param>
    ''' <param name="stTransaction">SqlTransaction</param>
    ''' <returns>clsDsCalendar dataset</returns>
    ''' <remarks>
    ''' This overload of this function will return a dataset containing every record in the database table.
    ''' </remarks>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsCalendar
        Using trace As TraceObject = New TraceObject()
            Try
                ' An empty or invalid sort order throws here, before any query runs.
                Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]" & " ORDER BY " & CheckCalendarOrderBy(strOrderBy)

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        Dim dsCalendar As New clsDsCalendar()
                        ' Rows go into the dataset table named "Calendar", as in GetDataSet.
                        sdaDataAdapter.Fill(dsCalendar, "Calendar")
                        Return dsCalendar
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCalendar.GetDataSet: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Returns a DataSet for Calendar table
    ''' </summary>
    ''' <param name="scConnection">SqlConnection</param>
    ''' <param name="stTransaction">SqlTransaction</param>
    ''' <param name="aspParams">Array of SqlParameter</param>
    ''' <returns>clsDsCalendar dataset</returns>
    ''' <remarks>
    ''' This overload of this function will return a dataset containing records which match the where criteria provided by the values of the aspParams() parameter.
    ''' ie. If you pass it (New SqlParameter("@CalendarID", 1235)), the returned dataset will contain all records with a CalendarID = 1235
    ''' </remarks>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsCalendar
        Using trace As TraceObject = New TraceObject()
            Try
                Dim colParams As List(Of String) = New List(Of String)()
                Dim spParam As SqlParameter

                Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Each parameter becomes "[Column] = @Column", joined with AND. With no
                    ' parameters, every row is returned.
                    colParams.Add("[" & CheckCalendarColumn(spParam.ParameterName.Trim("@"c)) & "] = " & spParam.ParameterName)
                Next

                If colParams.Count > 0 Then
                    strSQL += " WHERE " & Join(colParams.ToArray(), " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' The caller's SqlParameter objects are attached to this command, so each call
                    ' needs fresh instances.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        Dim dsCalendar As New clsDsCalendar()
                        sdaDataAdapter.Fill(dsCalendar, "Calendar")
                        Return dsCalendar
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCalendar.GetDataSet: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a DataSet for Calendar table
    ''' </summary>
    ''' <param name="strOrderBy">Comma separated list of column in ascending or descending order</param>
    ''' <param name="scConnection">SqlConnection</param>
    ''' <param name="stTransaction">SqlTransaction</param>
    ''' <param name="aspParams">Array of SqlParameter</param>
    ''' <returns>clsDsCalendar dataset</returns>
    ''' <remarks>
    ''' This overload of this function will return a dataset containing records which match the where criteria provided by the values of the aspParams() parameter.
    ''' ie. If you pass it (New SqlParameter("@CalendarID", 1235)), the returned dataset will contain all records with a CalendarID = 1235
    ''' </remarks>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsCalendar
        Using trace As TraceObject = New TraceObject()
            Try
                Dim colParams As List(Of String) = New List(Of String)()
                Dim spParam As SqlParameter

                Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    colParams.Add("[" & CheckCalendarColumn(spParam.ParameterName.Trim("@"c)) & "] = " & spParam.ParameterName)
                Next

                If colParams.Count > 0 Then
                    strSQL += " WHERE " & Join(colParams.ToArray(), " AND ")
                End If

                ' ORDER BY follows the optional WHERE clause, and the sort text must pass
                ' CheckCalendarOrderBy.
                strSQL += " ORDER BY " & CheckCalendarOrderBy(strOrderBy)

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' The caller's SqlParameter objects are attached to this command, so each call
                    ' needs fresh instances.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        Dim dsCalendar As New clsDsCalendar()
                        sdaDataAdapter.Fill(dsCalendar, "Calendar")
                        Return dsCalendar
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCalendar.GetDataSet: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a DataSet for Calendar table
    ''' </summary>
    ''' <param name="scConnection">SqlConnection</param>
    ''' <param name="stTransaction">SqlTransaction</param>
    ''' <param name="aspParams">Array of SqlParameter</param>
    ''' <returns>clsDsCalendar dataset</returns>
    ''' <remarks>
    ''' This overload of this function will return a dataset containing records which match the wheres criteria provided by the values of the aspParams() parameter
    ''' </remarks>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsCalendar
        Using trace As TraceObject = New TraceObject()
            Try
                Dim colParams As List(Of String) = New List(Of String)()
                Dim spParam As SqlParameter

                Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Only String values use LIKE, with any wildcards supplied in the value. Other
                    ' value types keep "=".
                    If TypeOf (spParam.Value) Is String Then
                        colParams.Add("[" & CheckCalendarColumn(spParam.ParameterName.Trim("@"c)) & "] LIKE " & spParam.ParameterName)
                    Else
                        colParams.Add("[" & CheckCalendarColumn(spParam.ParameterName.Trim("@"c)) & "] = " & spParam.ParameterName)
                    End If
                Next

                If colParams.Count > 0 Then
                    strSQL += " WHERE " & Join(colParams.ToArray(), " AND ")
                End If

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' The caller's SqlParameter objects are attached to this command, so each call
                    ' needs fresh instances.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        Dim dsCalendar As New clsDsCalendar()
                        sdaDataAdapter.Fill(dsCalendar, "Calendar")
                        Return dsCalendar
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCalendar.GetDataSet: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a DataSet for Calendar table
    ''' </summary>
    ''' <param name="strOrderBy">Comma separated list of column in ascending or descending order</param>
    ''' <param name="scConnection">SqlConnection</param>
    ''' <param name="stTransaction">SqlTransaction</param>
    ''' <param name="aspParams">Array of SqlParameter</param>
    ''' <returns>clsDsCalendar dataset</returns>
    ''' <remarks>
    ''' This overload of this function will return a dataset containing records which match the where criteria provided by the values of the aspParams() parameter.
    ''' ie. If you pass it (New SqlParameter("@CalendarID", 1235)), the returned dataset will contain all records with a CalendarID = 1235
    ''' </remarks>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsCalendar
        Using trace As TraceObject = New TraceObject()
            Try
                Dim colParams As List(Of String) = New List(Of String)()
                Dim spParam As SqlParameter

                Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Only String values use LIKE, with any wildcards supplied in the value. Other
                    ' value types keep "=".
                    If TypeOf (spParam.Value) Is String Then
                        colParams.Add("[" & CheckCalendarColumn(spParam.ParameterName.Trim("@"c)) & "] LIKE " & spParam.ParameterName)
                    Else
                        colParams.Add("[" & CheckCalendarColumn(spParam.ParameterName.Trim("@"c)) & "] = " & spParam.ParameterName)
                    End If
                Next

                If colParams.Count > 0 Then
                    strSQL += " WHERE " & Join(colParams.ToArray(), " AND ")
                End If

                ' ORDER BY follows the optional WHERE clause, and the sort text must pass
                ' CheckCalendarOrderBy.
                strSQL += " ORDER BY " & CheckCalendarOrderBy(strOrderBy)

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' The caller's SqlParameter objects are attached to this command, so each call
                    ' needs fresh instances.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        Dim dsCalendar As New clsDsCalendar()
                        sdaDataAdapter.Fill(dsCalendar, "Calendar")
                        Return dsCalendar
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCalendar.GetDataSet: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a DataSet for Calendar table
    ''' </summary>
    ''' <param name="scConnection">SqlConnection</param>
    ''' <param name="stTransaction">SqlTransaction</param>
    ''' <param name="intCalendarID">Int32</param>
    ''' <returns>clsDsCalendar dataset</returns>
    ''' <remarks>
    ''' This overload of this function will return a dataset containing records having CalendarID = intCalendarID
    ''' </remarks>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intCalendarID As Int32) As clsDsCalendar
        Using trace As TraceObject = New TraceObject()
            Try
                Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar] WHERE [CalendarID] = @CalendarID"

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' An id with no row yields a dataset whose Calendar table is empty, rather
                    ' than an error.
                    scCommand.Parameters.AddWithValue("@CalendarID", intCalendarID)

                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        Dim dsCalendar As New clsDsCalendar()
                        sdaDataAdapter.Fill(dsCalendar, "Calendar")
                        Return dsCalendar
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCalendar.GetDataSet: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns a DataSet for Calendar table
    ''' </summary>
    ''' <param name="scConnection">SqlConnection</param>
    ''' <param name="stTransaction">SqlTransaction</param>
    ''' <param name="intCalendarID">Int32</param>
    ''' <returns>clsDsCalendar dataset</returns>
    ''' <remarks>
    ''' This overload of this function will return a dataset containing records having CalendarID = intCalendarID
    ''' </remarks>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intCalendarID As Int32) As clsDsCalendar
        ' This runs the same query and returns the same result as GetDataSet by id; only the
        ' method name in the error message differs.
        Using trace As TraceObject = New TraceObject()
            Try
                Dim strSQL As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar] WHERE [CalendarID] = @CalendarID"

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    scCommand.Parameters.AddWithValue("@CalendarID", intCalendarID)

                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        Dim dsCalendar As New clsDsCalendar()
                        sdaDataAdapter.Fill(dsCalendar, "Calendar")
                        Return dsCalendar
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbCalendar.GetRecord: Error retrieving data from table ""Calendar"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region


End Class

Option Explicit On
Option Strict On

Imports GalneVan.modPerformance

Partial Public NotInheritable Class clsDbCalendar

#Region "CALENDAR Database Access Methods"

  ' ----- CALENDAR TABLE Methods -----

  ' Query database for Calendar records with specified field values.
  ' NOTE: Wildcards and partial field values may be used when querying.
  ' & and other SQL encoding issues are handled automatically in this routine.
  ' aspParams - array of SqlParameters with [ParameterName] and [Value] set.
  ' ' aspParams must each start with a '@'. For example, @FirstName
  ' Returns:  clsDsCalendar dataset containing table Calendar.
  '           Throws an exception on an error.
  Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As _
      clsDsCalendar
    ' Returns a dataset whose Calendar table holds every matching row. When nothing matches, the
    ' table is empty; the result is never Nothing.
    Using T As New modPerformance.TraceObject
      Try
        ' Build string for filter / where clause.
        Dim strSql As String
        Dim astrSqlWhere As New List(Of String)
        Dim spParam As SqlClient.SqlParameter

        ' select / from.
        strSql = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday]" & _
            " FROM [Calendar]"

        ' Ensure all parameters start with "@" and create where clause.
        For Each spParam In aspParams
          ' This check runs inside the Try, so the caller does not receive it as thrown here. The
          ' general handler below catches it and wraps it in the "Error retrieving data"
          ' ApplicationException.
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'." & _
                                           " Parameter: " & spParam.ParameterName)
          End If
          ' Add to where clause array.
          If TypeOf spParam.Value Is String Then
            ' The column name is the parameter name with its '@' stripped, so "@Name" becomes
            ' "[Name] LIKE @Name". Every parameter name must therefore match a Calendar column
            ' exactly, or the query fails. Only String values get LIKE. Any % or _ wildcards must
            ' be in the value itself, and a string without them matches as an exact value.
            astrSqlWhere.Add("[" & spParam.ParameterName.Trim( _
                                {"@"c}) & "] LIKE " & spParam.ParameterName)
          Else
            ' Values that are not String, including DBNull and Nothing, are compared with "=" and
            ' never with LIKE.
            astrSqlWhere.Add("[" & spParam.ParameterName.Trim( _
                                {"@"c}) & "] = " & spParam.ParameterName)
          End If
        Next
        ' Determine if need add  WHERE  to SQL.
        If astrSqlWhere.Count > 0 Then
          ' Two parameters give " WHERE [CalendarDate] = @CalendarDate AND [Name] LIKE @Name",
          ' with clauses in parameter order. An empty parameter array adds no WHERE, so every row
          ' is returned.
          strSql &= " WHERE " & Join(astrSqlWhere.ToArray, " AND ")
        End If

        ' Populate a ds.
        Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
          ' Unlike the other methods, this one opens and owns its connection from
          ' g_strConnectionString. Leaving the Using block, including through the Return below,
          ' disposes the connection and so closes it.
          scConnection.Open()
          Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
            ' Sixty seconds, twice the ADO.NET default of 30.
            scCommand.CommandTimeout = 60
            ' Each SqlParameter now belongs to this command's collection. ADO.NET refuses to add
            ' the same object to another command, so callers must build new parameters for each
            ' call.
            scCommand.Parameters.AddRange(aspParams)
            Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
              ' Fill the DataSet.
              Dim dsCalendar As New clsDsCalendar
              ' The "Calendar" name maps the result into the dataset's Calendar table. Without it,
              ' Fill would use the default source name "Table".
              sdaAdapter.Fill(dsCalendar, "Calendar")
              Return dsCalendar
            End Using
          End Using
          scConnection.Close()
        End Using

      Catch ex As Threading.ThreadAbortException
        ' A ThreadAbortException is logged and rethrown unchanged, so the handler below does not
        ' wrap it in an ApplicationException.
        T.Exception(ex)
        Throw
      Catch ex As Exception
        T.Exception(ex)
        ' The original exception is kept as InnerException, and its message is appended for the
        ' caller.
        Throw New ApplicationException("clsDbCalendar.GetRecord: Error retrieving data" & _
                                       " from table ""Calendar"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ' Query database for the first Calendar datarow.
  ' NOTE: Only the first row returned is used.
  Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection) As _
    clsDrCalendar

    ' Returns the first row of the whole table. With no WHERE or ORDER BY, SQL Server does not
    ' guarantee which row comes first, so repeated calls may return different rows.
    Using T As New modPerformance.TraceObject()
      Dim drRecord As clsDrCalendar = Nothing

      Try
        ' Initialise the command string.
        Dim strSql As String = _
        "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday]" & _
            " FROM [Calendar]"

        ' scConnection may be open or closed. Fill opens a closed connection for the call and
        ' closes it again, and it leaves an open connection open.
        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
          scCommand.CommandTimeout = 60
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
            ' Reading the first row as clsDrCalendar relies on this typed table creating rows of
            ' that type.
            Using dtTable As New clsDtCalendar()
              ' Fill DataTable.
              sdaAdapter.Fill(dtTable)

              ' Check number of rows returned.
              Select Case dtTable.Rows.Count
                ' More than one row is not treated as an error; rows after the first are dropped.
                Case 0
                  ' No row found - default to Nothing.
                Case Else
                  ' Get the datarow.
                  drRecord = CType(dtTable.Rows(0), clsDrCalendar)
              End Select
            End Using
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        T.Exception(ex)
        Throw
      Catch ex As Exception
        T.Exception(ex)
        Throw New ApplicationException("clsDbCalendar.GetDataRow: Error retrieving data" & _
                                       " from table ""Calendar"": " & ex.Message, ex)
      End Try

      ' Nothing here means no row matched. Errors never reach this line because both handlers
      ' throw.
      Return drRecord
    End Using
  End Function

  ' Query database for a datarow with the specified DataRow Field values.
  ' NOTE: Partial field values cannot be specified, and only the first row returned is used.
  ' aspParams - array of SqlParameters with [ParameterName] and [Value] set.
  ' ' aspParams must each start with a '@'. For example, @FirstName
  Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, _
    ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrCalendar

    ' Exact-match single-row lookup. Every condition uses "=", even for strings, so % and _ in a
    ' value are matched literally. If several rows match, only the first one sent is returned.
    Using T As New modPerformance.TraceObject()
      Dim drRecord As clsDrCalendar = Nothing

      Try
        ' Build string for filter / where clause.
        Dim strSql As String
        Dim astrSqlWhere As New List(Of String)
        Dim spParam As SqlClient.SqlParameter

        ' Initialise the command string.
        strSql = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday]" & _
            " FROM [Calendar]"

        ' Ensure all parameters start with "@" and create where clause.
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'." & _
                                           " Parameter: " & spParam.ParameterName)
          End If
          ' Add to where clause array.
          ' NOTE: LIKE is NEVER used - we want only a SINGLE record which should by definition
          '         be FULLY defined by parameters.
          astrSqlWhere.Add("[" & spParam.ParameterName.Trim( _
                                {"@"c}) & "] = " & spParam.ParameterName)
        Next
        ' Determine if need add  WHERE  to SQL.
        If astrSqlWhere.Count > 0 Then
          ' An empty parameter array leaves the query unfiltered, so this overload then behaves
          ' like the one without parameters.
          strSql &= " WHERE " & Join(astrSqlWhere.ToArray, " AND ")
        End If

        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
            Using dtTable As New clsDtCalendar()
              ' Fill DataTable.
              sdaAdapter.Fill(dtTable)

              ' Check number of rows returned.
              Select Case dtTable.Rows.Count
                Case 0
                  ' No row found - default to Nothing.
                Case Else
                  ' Get the datarow.
                  drRecord = CType(dtTable.Rows(0), clsDrCalendar)
              End Select
            End Using
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        T.Exception(ex)
        Throw
      Catch ex As Exception
        T.Exception(ex)
        Throw New ApplicationException("clsDbCalendar.GetDataRow: Error retrieving data" & _
                                       " from table ""Calendar"": " & ex.Message, ex)
      End Try

      Return drRecord
    End Using
  End Function

  ' Query database for a datarow with the specified DataRow Field values.
  ' NOTE: Wildcards and partial field values may be used, and only the first row returned is used.
  ' aspParams - array of SqlParameters with [ParameterName] and [Value] set.
  ' ' aspParams must each start with a '@'. For example, @FirstName
  Friend Shared Function GetDataRowLike(ByVal scConnection As SqlClient.SqlConnection, _
    ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrCalendar

    ' Same as GetDataRow with parameters, except String values use LIKE. A pattern such as
    ' "Christmas%" can match many rows, and only the first is kept.
    Using T As New modPerformance.TraceObject()
      Dim drRecord As clsDrCalendar = Nothing

      Try
        ' Build string for filter / where clause.
        Dim strSql As String
        Dim astrSqlWhere As New List(Of String)
        Dim spParam As SqlClient.SqlParameter

        ' Initialise the command string.
        strSql = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday]" & _
            " FROM [Calendar]"

        ' Ensure all parameters start with "@" and create where clause.
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'." & _
                                           " Parameter: " & spParam.ParameterName)
          End If
          ' Add to where clause array.
          If TypeOf spParam.Value Is String Then
            astrSqlWhere.Add("[" & spParam.ParameterName.Trim( _
                                {"@"c}) & "] LIKE " & spParam.ParameterName)
          Else
            astrSqlWhere.Add("[" & spParam.ParameterName.Trim( _
                                {"@"c}) & "] = " & spParam.ParameterName)
          End If
        Next
        ' Determine if need add  WHERE  to SQL.
        If astrSqlWhere.Count > 0 Then
          strSql &= " WHERE " & Join(astrSqlWhere.ToArray, " AND ")
        End If

        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
            Using dtTable As New clsDtCalendar()
              ' Fill DataTable.
              sdaAdapter.Fill(dtTable)

              ' Check number of rows returned.
              Select Case dtTable.Rows.Count
                ' No match returns Nothing rather than throwing, so callers must test the result.
                Case 0
                  ' No row found - default to Nothing.
                Case Else
                  ' Get the datarow.
                  drRecord = CType(dtTable.Rows(0), clsDrCalendar)
              End Select
            End Using
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        T.Exception(ex)
        Throw
      Catch ex As Exception
        T.Exception(ex)
        Throw New ApplicationException("clsDbCalendar.GetDataRow: Error retrieving data" & _
                                       " from table ""Calendar"": " & ex.Message, ex)
      End Try

      Return drRecord
    End Using
  End Function

  ''' <summary>
  ''' Gets a DataRow for the specified CalendarID.
  ''' </summary>
  ''' <param name="scConnection">Database connection.</param>
  ''' <param name="intCalendarID">Database unique identifier for Calendar.</param>
  ''' <returns>DataRow object if found, or Nothing if not.</returns>
  Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, _
      ByVal intCalendarID As Integer) As clsDrCalendar
    ' The ID is bound through @CalendarID, so no WHERE text is built from input in this overload.
    Using T As New modPerformance.TraceObject()
      Dim drRecord As clsDrCalendar = Nothing

      Try
        ' Initialise the command string.
        Dim strSql As String = _
        "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar] WHERE [CalendarID] = @CalendarID"

        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
          scCommand.CommandTimeout = 60
          ' AddWithValue infers SqlDbType.Int from the Integer argument.
          scCommand.Parameters.AddWithValue("@CalendarID", intCalendarID)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
            Using dtTable As New clsDtCalendar()
              ' Fill DataTable.
              sdaAdapter.Fill(dtTable)

              ' Check number of rows returned.
              Select Case dtTable.Rows.Count
                ' Zero rows gives Nothing. Otherwise the first row is taken, whatever the count.
                Case 0
                  ' No row found - default to Nothing.
                Case Else
                  ' Get the datarow.
                  drRecord = CType(dtTable.Rows(0), clsDrCalendar)
              End Select
            End Using
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        T.Exception(ex)
        Throw
      Catch ex As Exception
        T.Exception(ex)
        Throw New ApplicationException("clsDbCalendar.GetDataRow: Error retrieving data" & _
                                       " from table ""Calendar"": " & ex.Message, ex)
      End Try

      Return drRecord
    End Using
  End Function

  ' Retrieve DataTable with records (all records).
  ' Throws an ApplicationException on error.
  Friend Shared Function GetDataTable( _
      ByVal scConnection As SqlClient.SqlConnection) As clsDtCalendar
    ' Loads the whole table with no filter. An empty table gives an empty clsDtCalendar, never
    ' Nothing.
    Using T As New modPerformance.TraceObject()
      Try
        ' Initialise the command string.
        Dim strSql As String = _
          "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
          scCommand.CommandTimeout = 60
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
            Dim dtCalendar As New clsDtCalendar()
            ' Fill DataTable.
            sdaAdapter.Fill(dtCalendar)
            ' The table is not disposed here, so ownership passes to the caller.
            Return dtCalendar
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        T.Exception(ex)
        Throw
      Catch ex As Exception
        T.Exception(ex)
        Throw New ApplicationException("clsDbCalendar.GetDataTable: Error retrieving data" & _
                                       " from table ""Calendar"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ' Retrieve DataTable with records (all records) and
  ' specify an Order By sort SQL condition.
  ' strOrderBy = SQL Order By condition.
  ' Throws an ApplicationException on error.
  Friend Shared Function GetDataTableSort( _
      ByVal strOrderBy As String, _
      ByVal scConnection As SqlClient.SqlConnection) As clsDtCalendar
    ' strOrderBy is appended exactly as written, so it must be a complete ORDER BY list such as
    ' "[CalendarDate] DESC". An empty or invalid value fails at Fill and reaches the caller as an
    ' ApplicationException.
    Using T As New modPerformance.TraceObject()
      Try
        ' Initialise the command string.
        Dim strSql As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday]" & _
            " FROM [Calendar] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
          scCommand.CommandTimeout = 60
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
            Dim dtCalendar As New clsDtCalendar()
            ' Fill DataTable.
            sdaAdapter.Fill(dtCalendar)
            Return dtCalendar
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        T.Exception(ex)
        Throw
      Catch ex As Exception
        T.Exception(ex)
        Throw New ApplicationException("clsDbCalendar.GetDataTable: Error retrieving data" & _
                                       " from table ""Calendar"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ' Query database for all Calendar records with specified field values.
  ' aspParams - array of SqlParameters with [ParameterName] and [Value] set.
  ' ' aspParams must each start with a '@'. For example, @FirstName
  ' Throws an ApplicationException on error.
  Friend Shared Function GetDataTable( _
      ByVal scConnection As SqlClient.SqlConnection, _
      ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtCalendar
    ' Returns all rows matching every parameter exactly; strings get "=" as well, never LIKE.
    Using T As New modPerformance.TraceObject()
      Try
        ' Build string for filter / where clause.
        Dim strSql As String
        Dim astrSqlWhere As New List(Of String)
        Dim spParam As SqlClient.SqlParameter

        ' select / from.
        strSql = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday]" & _
            " FROM [Calendar]"

        ' Ensure all parameters start with "@" and create where clause.
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'." & _
                                           " Parameter: " & spParam.ParameterName)
          End If
          ' Add to where clause array.
          ' NOTE: LIKE is NEVER used - only exact matches on the parameters.
          astrSqlWhere.Add("[" & spParam.ParameterName.Trim( _
                              {"@"c}) & "] = " & spParam.ParameterName)
        Next
        ' Determine if need add  WHERE  to SQL.
        If astrSqlWhere.Count > 0 Then
          ' An empty parameter array adds no WHERE, so the whole table is returned.
          strSql &= " WHERE " & Join(astrSqlWhere.ToArray, " AND ")
        End If

        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
            Dim dtCalendar As New clsDtCalendar()
            ' Fill DataTable.
            sdaAdapter.Fill(dtCalendar)
            Return dtCalendar
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        T.Exception(ex)
        Throw
      Catch ex As Exception
        T.Exception(ex)
        Throw New ApplicationException("clsDbCalendar.GetDataTable: Error retrieving data" & _
                                       " from table ""Calendar"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ' Query database for all Calendar records with specified field values and
  ' specify an Order By sort SQL condition.
  ' aspParams - array of SqlParameters with [ParameterName] and [Value] set.
  ' ' aspParams must each start with a '@'. For example, @FirstName
  ' strOrderBy = SQL Order By condition.
  ' Throws an ApplicationException on error.
  Friend Shared Function GetDataTableSort( _
      ByVal strOrderBy As String, _
      ByVal scConnection As SqlClient.SqlConnection, _
      ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtCalendar
    ' Exact-match filter followed by the caller's sort. strOrderBy follows the same rules as in
    ' the unfiltered GetDataTableSort.
    Using T As New modPerformance.TraceObject()
      Try
        ' Build string for filter / where clause.
        Dim strSql As String
        Dim astrSqlWhere As New List(Of String)
        Dim spParam As SqlClient.SqlParameter

        ' select / from.
        strSql = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday]" & _
            " FROM [Calendar]"

        ' Ensure all parameters start with "@" and create where clause.
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'." & _
                                           " Parameter: " & spParam.ParameterName)
          End If
          ' Add to where clause array.
          ' NOTE: LIKE is NEVER used - only exact matches on the parameters.
          astrSqlWhere.Add("[" & spParam.ParameterName.Trim( _
                              {"@"c}) & "] = " & spParam.ParameterName)
        Next
        ' Determine if need add  WHERE  to SQL.
        If astrSqlWhere.Count > 0 Then
          ' ORDER BY must come after WHERE, so the filter is added first and strOrderBy last.
          strSql &= " WHERE " & Join(astrSqlWhere.ToArray, " AND ")
        End If

        ' Add the Order By condition to SQL statement.
        strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
            Dim dtCalendar As New clsDtCalendar()
            ' Fill DataTable.
            sdaAdapter.Fill(dtCalendar)
            Return dtCalendar
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        T.Exception(ex)
        Throw
      Catch ex As Exception
        T.Exception(ex)
        Throw New ApplicationException("clsDbCalendar.GetDataTable: Error retrieving data" & _
                                       " from table ""Calendar"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ' Query database for Calendar records with specified field values.
  ' NOTE: Wildcards and partial field values may be used when querying.
  ' & and other SQL encoding issues are handled automatically in this routine.
  ' aspParams - array of SqlParameters with [ParameterName] and [Value] set.
  ' ' aspParams must each start with a '@'. For example, @FirstName
  ' Returns:  clsDtCalendar containing records from table Calendar.
  '           Throws an exception on an error.
  Friend Shared Function GetDataTableLike( _
      ByVal scConnection As SqlClient.SqlConnection, _
      ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtCalendar
    ' Same filter rules as GetRecordLike, but this method uses the caller's connection and returns
    ' a table instead of a dataset. No match gives an empty table.
    Using T As New modPerformance.TraceObject
      Try
        ' Build string for filter / where clause.
        Dim strSql As String
        Dim astrSqlWhere As New List(Of String)
        Dim spParam As SqlClient.SqlParameter

        ' select / from.
        strSql = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday]" & _
            " FROM [Calendar]"

        ' Ensure all parameters start with "@" and create where clause.
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'." & _
                                           " Parameter: " & spParam.ParameterName)
          End If
          ' Add to where clause array.
          If TypeOf spParam.Value Is String Then
            astrSqlWhere.Add("[" & spParam.ParameterName.Trim( _
                                {"@"c}) & "] LIKE " & spParam.ParameterName)
          Else
            astrSqlWhere.Add("[" & spParam.ParameterName.Trim( _
                                {"@"c}) & "] = " & spParam.ParameterName)
          End If
        Next
        ' Determine if need add  WHERE  to SQL.
        If astrSqlWhere.Count > 0 Then
          ' With only non-string values, every clause is "=", and the result is the same as
          ' GetDataTable with the same parameters.
          strSql &= " WHERE " & Join(astrSqlWhere.ToArray, " AND ")
        End If

        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
            Dim dtCalendar As New clsDtCalendar()
            ' Fill DataTable.
            sdaAdapter.Fill(dtCalendar)
            Return dtCalendar
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        T.Exception(ex)
        Throw
      Catch ex As Exception
        T.Exception(ex)
        Throw New ApplicationException("clsDbCalendar.GetDataTable: Error retrieving data" & _
                                       " from table ""Calendar"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ' Query database for Calendar records with specified field values and
  ' specify an Order By sort SQL condition.
  ' NOTE: Wildcards and partial field values may be used when querying.
  ' & and other SQL encoding issues are handled automatically in this routine.
  ' aspParams - array of SqlParameters with [ParameterName] and [Value] set.
  ' ' aspParams must each start with a '@'. For example, @FirstName
  ' strOrderBy = SQL Order By condition.
  ' Returns:  clsDtCalendar containing records from table Calendar.
  '           Throws an exception on an error.
  Friend Shared Function GetDataTableLikeSort( _
    ByVal strOrderBy As String, _
    ByVal scConnection As SqlClient.SqlConnection, _
    ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtCalendar
    ' String values use LIKE and other values use "=", then the rows are sorted by strOrderBy.
    Using T As New modPerformance.TraceObject
      Try
        ' Build string for filter / where clause.
        Dim strSql As String
        Dim astrSqlWhere As New List(Of String)
        Dim spParam As SqlClient.SqlParameter

        ' select / from.
        strSql = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday]" & _
            " FROM [Calendar]"

        ' Ensure all parameters start with "@" and create where clause.
        For Each spParam In aspParams
          If Not spParam.ParameterName.StartsWith("@") Then
            Throw New ApplicationException("Parameter name missing leading '@'." & _
                                           " Parameter: " & spParam.ParameterName)
          End If
          ' Add to where clause array.
          If TypeOf spParam.Value Is String Then
            astrSqlWhere.Add("[" & spParam.ParameterName.Trim( _
                                {"@"c}) & "] LIKE " & spParam.ParameterName)
          Else
            astrSqlWhere.Add("[" & spParam.ParameterName.Trim( _
                                {"@"c}) & "] = " & spParam.ParameterName)
          End If
        Next
        ' Determine if need add  WHERE  to SQL.
        If astrSqlWhere.Count > 0 Then
          ' The WHERE clause has to be complete before ORDER BY is appended below.
          strSql &= " WHERE " & Join(astrSqlWhere.ToArray, " AND ")
        End If

        ' Add the Order By condition to SQL statement.
        strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddRange(aspParams)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
            Dim dtCalendar As New clsDtCalendar()
            ' Fill DataTable.
            sdaAdapter.Fill(dtCalendar)
            Return dtCalendar
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        T.Exception(ex)
        Throw
      Catch ex As Exception
        T.Exception(ex)
        Throw New ApplicationException("clsDbCalendar.GetDataTable: Error retrieving data" & _
                                       " from table ""Calendar"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  '  ---- Retrieve a Calendar datatable with...
  ' CalendarID = supplied value.
  Friend Shared Function GetDataTable( _
    ByVal scConnection As SqlClient.SqlConnection, _
    ByVal intCalendarID As Integer) As clsDtCalendar
    ' Returns a table rather than a row, so no match gives zero rows instead of Nothing.
    Using T As New modPerformance.TraceObject()
      Try
        ' Initialise the command string.
        Dim strSql As String = _
          "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar] WHERE [CalendarID] = @CalendarID"

        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddWithValue("@CalendarID", intCalendarID)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
            Dim dtCalendar As New clsDtCalendar()
            ' Fill DataTable.
            sdaAdapter.Fill(dtCalendar)
            Return dtCalendar
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        T.Exception(ex)
        Throw
      Catch ex As Exception
        T.Exception(ex)
        Throw New ApplicationException("clsDbCalendar.GetDataTable: Error retrieving data" & _
                                       " from table ""Calendar"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ' Retrieve DataTable with records for the supplied CalendarID and
  ' specify an Order By sort SQL condition.
  ' strOrderBy = SQL Order By condition.
  ' Throws an ApplicationException on error.
  Friend Shared Function GetDataTableSort( _
      ByVal strOrderBy As String, _
      ByVal scConnection As SqlClient.SqlConnection, _
    ByVal intCalendarID As Integer) As clsDtCalendar
    ' strOrderBy is appended after the CalendarID filter and follows the same rules as in the
    ' other sorted methods.
    Using T As New modPerformance.TraceObject()
      Try
        ' Initialise the command string.
        Dim strSql As String = _
          "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar] WHERE [CalendarID] = @CalendarID" & _
            " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
          scCommand.CommandTimeout = 60
          scCommand.Parameters.AddWithValue("@CalendarID", intCalendarID)
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
            Dim dtCalendar As New clsDtCalendar()
            ' Fill DataTable.
            sdaAdapter.Fill(dtCalendar)
            Return dtCalendar
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        T.Exception(ex)
        Throw
      Catch ex As Exception
        T.Exception(ex)
        Throw New ApplicationException("clsDbCalendar.GetDataTable: Error retrieving data" & _
                                       " from table ""Calendar"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ' Get a DataSet with all Calendar records.
  ' Throws an ApplicationException on error.
  Friend Shared Function GetDataSet( _
      ByVal scConnection As SqlClient.SqlConnection) As clsDsCalendar
    ' Fills the Calendar table of a new typed dataset from the caller's connection. The dataset is
    ' returned to the caller, who then owns it.
    Using T As New modPerformance.TraceObject()
      Try
        ' Initialise the command string.
        Dim strSql As String = _
        "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday]" & _
            " FROM [Calendar]"

        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
          scCommand.CommandTimeout = 60
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
            ' Each call creates a new dataset, so rows loaded earlier are never merged into the
            ' result.
            Dim dsCalendar As New clsDsCalendar
            ' Fill the DataSet.
            sdaAdapter.Fill(dsCalendar, "Calendar")
            Return dsCalendar
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        T.Exception(ex)
        Throw
      Catch ex As Exception
        T.Exception(ex)
        Throw New ApplicationException("clsDbCalendar.GetDataSet: Error retrieving data" & _
                                       " from table ""Calendar"": " & ex.Message, ex)
      End Try
    End Using
  End Function

  ' Retrieve DataSet (all records) and
  ' specify a Order By sort SQL condition.
  ' strOrderBy = SQL Order By condition.
  ' Throws an ApplicationException on error.
  Friend Shared Function GetDataSetSort( _
      ByVal strOrderBy As String, _
      ByVal scConnection As SqlClient.SqlConnection) As clsDsCalendar
    ' strOrderBy must be valid SQL after ORDER BY. Rows are
    ' loaded into the dataset's Calendar table in that order.
    Using T As New modPerformance.TraceObject()
      Try
        ' Initialise the command string.
        Dim strSql As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday]" & _
            " FROM [Calendar] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

        ' As elsewhere, the connection may be open or closed, because Fill restores its original
        ' state after reading.
        Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
          scCommand.CommandTimeout = 60
          Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
            Dim dsCalendar As New clsDsCalendar
            ' Fill the DataSet.
            sdaAdapter.Fill(dsCalendar, "Calendar")
            Return dsCalendar
          End Using
        End Using

      Catch ex As Threading.ThreadAbortException
        T.Exception(ex)
        Throw
      Catch ex As Exception
        T.Exception(ex)
        Throw New ApplicationException("clsDbCalendar.GetDataSet: Error retrieving data" & _
                                       " from table ""Calendar"": " & ex.Message, ex)
      End Try
    End Using
  End Function

#End Region

End Class

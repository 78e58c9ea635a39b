Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbCalendar


#Region "Update"


    ''' <summary>Updates a row in the Calendar table. </summary>
    ''' <param name="intCalendarID">An Integer expression containing the value for the column CalendarID</param>
    Friend Shared Sub Update(ByVal intCalendarID As Integer, ByVal ParamArray aspParams() As SqlParameter)
        ' Opens its own connection and runs the update outside any transaction, so each call
        ' commits on its own. With no aspParams the SET list is empty and the server rejects the
        ' statement. The row count from ExecuteNonQuery is ignored, so an intCalendarID that
        ' matches no row changes nothing and raises no error.
        Using objTrace = New TraceObject
            Try
                'construct command string
                Dim listColumnAssignment = New List(Of String)
                For Each sp As SqlParameter In aspParams
                    ' The column name is the parameter name without its '@', so "@Name" becomes
                    ' "[Name] = @Name". A name that is not a Calendar column fails only when the
                    ' command runs. This check throws inside the Try, before any connection is
                    ' opened, so the caller receives it wrapped in the ApplicationException below.
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    'note: assumes column name is identical to parameter name
                    listColumnAssignment.Add("[" & sp.ParameterName.TrimStart("@"c) & "] = " & sp.ParameterName)
                Next 'sp

                'construct command string
                Dim strSqlCommand As String = "UPDATE [Calendar] SET " & String.Join(", ", listColumnAssignment.ToArray()) & " WHERE [CalendarID] = @CalendarID"

                'connect to database
                Using scConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    'construct command
                    Using scCommand = New SqlCommand(strSqlCommand, scConnection)
                        ' Sixty seconds is twice the SqlCommand default of 30.
                        scCommand.CommandTimeout = 60 '60 second timeout

                        'assign parameters
                        scCommand.Parameters.Add("@CalendarID", SqlDbType.Int).Value = intCalendarID
                        ' AddRange attaches the caller's SqlParameter objects to this command. A
                        ' SqlParameter can belong to only one parameter collection, so the same
                        ' objects cannot be passed to a second call and new ones are needed each
                        ' time. aspParams must not contain @CalendarID, which is already added
                        ' above.
                        scCommand.Parameters.AddRange(aspParams)

                        'execute command
                        scCommand.ExecuteNonQuery()

                    End Using 'scCommand

                    'tidy up
                    scConnection.Close()

                End Using 'scConnection

            Catch ex As System.Threading.ThreadAbortException
                ' This Catch must stay ahead of the general one. The first matching Catch wins, so
                ' here a thread abort is logged and rethrown as itself rather than wrapped in
                ' ApplicationException.
                objTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                ' The original exception is kept as InnerException, and its message follows the
                ' method-name prefix.
                Throw New ApplicationException("clsDbCalendar.Update: Error updating record in table ""Calendar"": " & ex.Message, ex)

            End Try
        End Using 'objTrace
    End Sub

    ''' <summary>Updates a row in the Calendar table. </summary>
    ''' <param name="scConnection">A SqlConnection object</param>
    ''' <param name="intCalendarID">An Integer expression containing the value for the column CalendarID</param>
    ''' <param name="dtCalendarDate">A Date expression containing the value for the column CalendarDate</param>
    ''' <param name="strName">A String expression containing the value for the column Name</param>
    ''' <param name="blnIsPublicHoliday">A Boolean expression containing the value for the column IsPublicHoliday</param>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal intCalendarID As Integer, ByVal dtCalendarDate As Date, ByVal strName As String, ByVal blnIsPublicHoliday As Boolean)
        ' Expects scConnection to be open already and leaves it open; the caller owns it. If that
        ' connection has a pending local transaction, this command has no Transaction set and
        ' fails, so the overload taking stTransaction is needed then.
        Using objTrace = New TraceObject
            Try
                'construct command string
                Dim strSqlCommand As String = "UPDATE [Calendar] SET [CalendarDate] = @CalendarDate, [Name] = @Name, [IsPublicHoliday] = @IsPublicHoliday WHERE [CalendarID] = @CalendarID"

                'construct command
                Using scCommand = New SqlCommand(strSqlCommand, scConnection)
                    scCommand.CommandTimeout = 60 '60 second timeout

                    'assign parameters
                    scCommand.Parameters.Add("@CalendarID", SqlDbType.Int).Value = intCalendarID
                    ' SqlDbType.Date keeps only the date part, so 14:30 on a given day is stored
                    ' as that day alone.
                    scCommand.Parameters.Add("@CalendarDate", SqlDbType.Date).Value = dtCalendarDate
                    ' Nothing in strName is sent as no value, not as NULL, and the server rejects
                    ' the command for the missing @Name. No size is given, so it is taken from the
                    ' length of the value.
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                    scCommand.Parameters.Add("@IsPublicHoliday", SqlDbType.Bit).Value = blnIsPublicHoliday

                    'execute command
                    scCommand.ExecuteNonQuery()

                End Using 'scCommand

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCalendar.Update: Error updating record in table ""Calendar"": " & ex.Message, ex)

            End Try
        End Using 'objTrace
    End Sub

    ''' <summary>Updates a row in the Calendar table, using a DataRow. </summary>
    ''' <param name="scConnection">A SqlConnection object</param>
    ''' <param name="drRow">DataRow containing values for record to update</param>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal drRow As clsDrCalendar)
        ' Values come from the row's current version, CalendarID included. If CalendarID was
        ' changed in memory, the WHERE clause targets the new id. DBNull in a field is sent as
        ' NULL. A deleted row cannot be read through Item and throws.
        Using objTrace = New TraceObject
            Try
                'construct command string
                Dim strSqlCommand As String = "UPDATE [Calendar] SET [CalendarDate] = @CalendarDate, [Name] = @Name, [IsPublicHoliday] = @IsPublicHoliday WHERE [CalendarID] = @CalendarID"

                'construct command
                Using scCommand = New SqlCommand(strSqlCommand, scConnection)
                    scCommand.CommandTimeout = 60 '60 second timeout

                    'assign parameters
                    scCommand.Parameters.Add("@CalendarID", SqlDbType.Int).Value = drRow.Item(FieldNameCalendarID)
                    scCommand.Parameters.Add("@CalendarDate", SqlDbType.Date).Value = drRow.Item(FieldNameCalendarDate)
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow.Item(FieldNameName)
                    scCommand.Parameters.Add("@IsPublicHoliday", SqlDbType.Bit).Value = drRow.Item(FieldNameIsPublicHoliday)

                    'execute command
                    scCommand.ExecuteNonQuery()

                End Using 'scCommand

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCalendar.Update: Error updating record in table ""Calendar"": " & ex.Message, ex)

            End Try
        End Using 'objTrace
    End Sub

    ''' <summary>Updates a row in the Calendar table, based on the specified parameters. </summary>
    ''' <param name="scConnection">A SqlConnection object</param>
    ''' <param name="intCalendarID">An Integer expression containing the value for the column CalendarID</param>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal intCalendarID As Integer, ByVal ParamArray aspParams() As SqlParameter)
        ' Same rules as the connection-free overload with aspParams: parameter names map to
        ' columns, an empty list gives an invalid SET, and an unmatched id is silent. Here
        ' scConnection must already be open, and it stays open.
        Using objTrace = New TraceObject
            Try
                'construct command string
                Dim listColumnAssignment = New List(Of String)
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    'note: assumes column name is identical to parameter name
                    listColumnAssignment.Add("[" & sp.ParameterName.TrimStart("@"c) & "] = " & sp.ParameterName)
                Next 'sp

                'construct command string
                Dim strSqlCommand As String = "UPDATE [Calendar] SET " & String.Join(", ", listColumnAssignment.ToArray()) & " WHERE [CalendarID] = @CalendarID"

                'construct command
                Using scCommand = New SqlCommand(strSqlCommand, scConnection)
                    scCommand.CommandTimeout = 60 '60 second timeout

                    'assign parameters
                    scCommand.Parameters.Add("@CalendarID", SqlDbType.Int).Value = intCalendarID
                    ' These SqlParameter objects become tied to this command's collection, so a
                    ' second call needs fresh instances. aspParams must not contain @CalendarID.
                    scCommand.Parameters.AddRange(aspParams)

                    'execute command
                    scCommand.ExecuteNonQuery()

                End Using 'scCommand

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCalendar.Update: Error updating record in table ""Calendar"": " & ex.Message, ex)

            End Try
        End Using 'objTrace
    End Sub

    ''' <summary>Updates a row in the Calendar table. </summary>
    ''' <param name="scConnection">A SqlConnection object</param>
    ''' <param name="stTransaction">A SqlTransaction object</param>
    ''' <param name="intCalendarID">An Integer expression containing the value for the column CalendarID</param>
    ''' <param name="dtCalendarDate">A Date expression containing the value for the column CalendarDate</param>
    ''' <param name="strName">A String expression containing the value for the column Name</param>
    ''' <param name="blnIsPublicHoliday">A Boolean expression containing the value for the column IsPublicHoliday</param>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intCalendarID As Integer, ByVal dtCalendarDate As Date, ByVal strName As String, ByVal blnIsPublicHoliday As Boolean)
        ' stTransaction must belong to scConnection, or the command fails when it runs. The update
        ' then commits or rolls back with that transaction, which the caller ends.
        Using objTrace = New TraceObject
            Try
                'construct command string
                Dim strSqlCommand As String = "UPDATE [Calendar] SET [CalendarDate] = @CalendarDate, [Name] = @Name, [IsPublicHoliday] = @IsPublicHoliday WHERE [CalendarID] = @CalendarID"

                'construct command
                Using scCommand = New SqlCommand(strSqlCommand, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60 '60 second timeout

                    'assign parameters
                    scCommand.Parameters.Add("@CalendarID", SqlDbType.Int).Value = intCalendarID
                    scCommand.Parameters.Add("@CalendarDate", SqlDbType.Date).Value = dtCalendarDate
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = strName
                    scCommand.Parameters.Add("@IsPublicHoliday", SqlDbType.Bit).Value = blnIsPublicHoliday

                    'execute command
                    scCommand.ExecuteNonQuery()

                End Using 'scCommand

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCalendar.Update: Error updating record in table ""Calendar"": " & ex.Message, ex)

            End Try
        End Using 'objTrace
    End Sub

    ''' <summary>Updates a row in the Calendar table, using a DataRow. </summary>
    ''' <param name="scConnection">A SqlConnection object</param>
    ''' <param name="stTransaction">A SqlTransaction object</param>
    ''' <param name="drRow">DataRow containing values for record to update</param>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrCalendar)
        ' Same row rules as the DataRow overload without a transaction: current values, DBNull
        ' sent as NULL, CalendarID taken from the row. stTransaction must belong to scConnection.
        Using objTrace = New TraceObject
            Try
                'construct command string
                Dim strSqlCommand As String = "UPDATE [Calendar] SET [CalendarDate] = @CalendarDate, [Name] = @Name, [IsPublicHoliday] = @IsPublicHoliday WHERE [CalendarID] = @CalendarID"

                'construct command
                Using scCommand = New SqlCommand(strSqlCommand, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60 '60 second timeout

                    'assign parameters
                    scCommand.Parameters.Add("@CalendarID", SqlDbType.Int).Value = drRow.Item(FieldNameCalendarID)
                    scCommand.Parameters.Add("@CalendarDate", SqlDbType.Date).Value = drRow.Item(FieldNameCalendarDate)
                    scCommand.Parameters.Add("@Name", SqlDbType.NVarChar).Value = drRow.Item(FieldNameName)
                    scCommand.Parameters.Add("@IsPublicHoliday", SqlDbType.Bit).Value = drRow.Item(FieldNameIsPublicHoliday)

                    'execute command
                    scCommand.ExecuteNonQuery()

                End Using 'scCommand

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCalendar.Update: Error updating record in table ""Calendar"": " & ex.Message, ex)

            End Try
        End Using 'objTrace
    End Sub

    ''' <summary>Updates a row in the Calendar table, based on the specified parameters. </summary>
    ''' <param name="scConnection">A SqlConnection object</param>
    ''' <param name="stTransaction">A SqlTransaction object</param>
    ''' <param name="intCalendarID">An Integer expression containing the value for the column CalendarID</param>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal intCalendarID As Integer, ByVal ParamArray aspParams() As SqlParameter)
        ' Combines the aspParams rules with the transaction rules. Parameter names map to columns,
        ' and @CalendarID must not be passed again. stTransaction must belong to the open
        ' scConnection.
        Using objTrace = New TraceObject
            Try
                'construct command string
                Dim listColumnAssignment = New List(Of String)
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    'note: assumes column name is identical to parameter name
                    listColumnAssignment.Add("[" & sp.ParameterName.TrimStart("@"c) & "] = " & sp.ParameterName)
                Next 'sp

                'construct command string
                Dim strSqlCommand As String = "UPDATE [Calendar] SET " & String.Join(", ", listColumnAssignment.ToArray()) & " WHERE [CalendarID] = @CalendarID"

                'construct command
                Using scCommand = New SqlCommand(strSqlCommand, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60 '60 second timeout

                    'assign parameters
                    scCommand.Parameters.Add("@CalendarID", SqlDbType.Int).Value = intCalendarID
                    scCommand.Parameters.AddRange(aspParams)

                    'execute command
                    scCommand.ExecuteNonQuery()

                End Using 'scCommand

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCalendar.Update: Error updating record in table ""Calendar"": " & ex.Message, ex)

            End Try
        End Using 'objTrace
    End Sub


#End Region '"Update"

#Region "GetDataRow"


    ''' <summary>Returns a DataRow object containing a record from the Calendar table, or Nothing if no record was found. </summary>
    ''' <returns>clsDrCalendar</returns>
    Friend Shared Function GetDataRow() As clsDrCalendar
        ' Returns the first row of the whole table. With no ORDER BY, SQL does not define which
        ' row comes first, so the result can differ between calls on the same data. An empty table
        ' gives Nothing.
        Using objTrace = New TraceObject
            Dim drRow As clsDrCalendar

            Try
                ' Assigned inside the Try so drRow has a value on every path that reaches the
                ' Return; each Catch rethrows.
                drRow = Nothing

                'construct command string
                Dim strSqlCommand As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

                'connect to database
                Using scConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    'construct command
                    Using scCommand = New SqlCommand(strSqlCommand, scConnection)
                        scCommand.CommandTimeout = 60 '60 second timeout

                        'construct data adapter
                        Using sdaAdapter = New SqlDataAdapter(scCommand)
                            'fill datatable
                            Using dtTable = New clsDtCalendar()
                                sdaAdapter.Fill(dtTable)

                                'any record?
                                If dtTable.Rows.Count > 0 Then
                                    ' The assignment narrows DataRow to clsDrCalendar, so the rows
                                    ' clsDtCalendar creates must be of that type or an
                                    ' InvalidCastException is raised. The returned row still
                                    ' refers to dtTable after the table is disposed below.
                                    drRow = dtTable.Rows(0)
                                End If 'dtTable.Rows.Count > 0

                            End Using 'dtTable
                        End Using 'sdaAdapter
                    End Using 'scCommand

                    'tidy up
                    scConnection.Close()

                End Using 'scConnection

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCalendar.GetDataRow: Error retrieving data from table ""Calendar"": " & ex.Message, ex)

            End Try

            Return drRow
        End Using 'objTrace
    End Function

    ''' <summary>Returns a DataRow object containing a record from the Calendar table, or Nothing if no record was found. </summary>
    ''' <param name="aspParams">An array of SqlParameter objects</param>
    ''' <returns>clsDrCalendar</returns>
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDrCalendar
        ' Every parameter becomes an equality test joined by AND. "@Name" and "@IsPublicHoliday"
        ' give "WHERE [Name] = @Name AND [IsPublicHoliday] = @IsPublicHoliday". A DBNull value
        ' matches no row, since "= NULL" is never true under default ANSI_NULLS. When several rows
        ' match, which one comes first is not defined.
        Using objTrace = New TraceObject
            Dim drRow As clsDrCalendar

            Try
                drRow = Nothing

                'construct command string
                Dim strSqlCommand As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"
                Dim listWhere As New List(Of String)
                For Each sp As SqlParameter In aspParams
                    ' A parameter name without '@' is rejected before the connection opens. The
                    ' column name is the parameter name with the '@' removed.
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    'note: assumes column name is identical to parameter name
                    listWhere.Add("[" & sp.ParameterName.Trim("@") & "] = " & sp.ParameterName)
                Next 'sp
                ' With no parameters the WHERE clause is left out, so any first row of the table
                ' is returned.
                If listWhere.Count > 0 Then
                    strSqlCommand &= " WHERE " & Join(listWhere.ToArray(), " AND ")
                End If

                'connect to database
                Using scConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    'construct command
                    Using scCommand = New SqlCommand(strSqlCommand, scConnection)
                        scCommand.CommandTimeout = 60 '60 second timeout

                        'assign parameters
                        scCommand.Parameters.AddRange(aspParams)

                        'construct data adapter
                        Using sdaAdapter = New SqlDataAdapter(scCommand)
                            'fill datatable
                            Using dtTable = New clsDtCalendar()
                                sdaAdapter.Fill(dtTable)

                                'any record?
                                If dtTable.Rows.Count > 0 Then
                                    drRow = dtTable.Rows(0)
                                End If 'dtTable.Rows.Count > 0

                            End Using 'dtTable
                        End Using 'sdaAdapter
                    End Using 'scCommand

                    'tidy up
                    scConnection.Close()

                End Using 'scConnection

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCalendar.GetDataRow: Error retrieving data from table ""Calendar"": " & ex.Message, ex)

            End Try

            Return drRow
        End Using 'objTrace
    End Function

    ''' <summary>Returns a DataRow object containing a record from the Calendar table, or Nothing if no record was found. </summary>
    ''' <param name="aspParams">An array of SqlParameter objects</param>
    ''' <returns>clsDrCalendar</returns>
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDrCalendar
        ' String values are matched with LIKE, so the caller supplies any wildcards: "@Name" set
        ' to "%Day" matches names ending in "Day". Without a wildcard, LIKE acts as an exact
        ' match. Other value types use "=". Only the first matching row is returned, in no defined
        ' order.
        Using objTrace = New TraceObject
            Dim drRow As clsDrCalendar

            Try
                drRow = Nothing

                'construct command string
                Dim strSqlCommand As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"
                Dim listWhere As New List(Of String)
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    'note: assumes column name is identical to parameter name
                    If TypeOf (sp.Value) Is String Then
                        listWhere.Add("[" & sp.ParameterName.Trim("@") & "] LIKE " & sp.ParameterName)
                    Else
                        listWhere.Add("[" & sp.ParameterName.Trim("@") & "] = " & sp.ParameterName)
                    End If
                Next 'sp
                If listWhere.Count > 0 Then
                    strSqlCommand &= " WHERE " & Join(listWhere.ToArray(), " AND ")
                End If

                'connect to database
                Using scConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    'construct command
                    Using scCommand = New SqlCommand(strSqlCommand, scConnection)
                        scCommand.CommandTimeout = 60 '60 second timeout

                        'assign parameters
                        scCommand.Parameters.AddRange(aspParams)

                        'construct data adapter
                        Using sdaAdapter = New SqlDataAdapter(scCommand)
                            'fill datatable
                            Using dtTable = New clsDtCalendar()
                                sdaAdapter.Fill(dtTable)

                                'any record?
                                If dtTable.Rows.Count > 0 Then
                                    drRow = dtTable.Rows(0)
                                End If 'dtTable.Rows.Count > 0

                            End Using 'dtTable
                        End Using 'sdaAdapter
                    End Using 'scCommand

                    'tidy up
                    scConnection.Close()

                End Using 'scConnection

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCalendar.GetDataRow: Error retrieving data from table ""Calendar"": " & ex.Message, ex)

            End Try

            Return drRow
        End Using 'objTrace
    End Function

    ''' <summary>Returns a DataRow object containing a record from the Calendar table, or Nothing if no record was found. </summary>
    ''' <param name="intCalendarID">An Integer expression containing the value for the column CalendarID</param>
    ''' <returns>clsDrCalendar</returns>
    Friend Shared Function GetDataRow(ByVal intCalendarID As Integer) As clsDrCalendar
        ' Looks up a single row by key; AddWithValue infers SqlDbType.Int from the Integer
        ' argument. Returns Nothing when no row has this id.
        Using objTrace = New TraceObject
            Dim drRow As clsDrCalendar

            Try
                drRow = Nothing

                'construct command string
                Dim strSqlCommand As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar] WHERE [CalendarID] = @CalendarID"

                'connect to database
                Using scConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    'construct command
                    Using scCommand = New SqlCommand(strSqlCommand, scConnection)
                        scCommand.CommandTimeout = 60 '60 second timeout

                        'assign parameters
                        scCommand.Parameters.AddWithValue("@CalendarID", intCalendarID)

                        'execute command and return single record
                        Using sdaAdapter = New SqlDataAdapter(scCommand)
                            Using dtTable = New clsDtCalendar()
                                sdaAdapter.Fill(dtTable)

                                'any record?
                                If dtTable.Rows.Count > 0 Then
                                    ' The returned row still refers to dtTable after it is
                                    ' disposed, and the cast to clsDrCalendar depends on the row
                                    ' type clsDtCalendar creates.
                                    drRow = dtTable.Rows(0)
                                End If 'dtTable.Rows.Count > 0

                            End Using 'dtTable
                        End Using 'sdaDataAdapter
                    End Using 'scCommand

                    'tidy up
                    scConnection.Close()

                End Using 'scConnection

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCalendar.GetDataRow: Error retrieving data from table ""Calendar"": " & ex.Message, ex)

            End Try

            Return drRow
        End Using 'objTrace
    End Function


#End Region '"GetDataRow"

#Region "GetDataTable"


    ''' <summary>Returns a DataTable object containing all records from the Calendar table. </summary>
    ''' <returns>DataTable</returns>
    Friend Shared Function GetDataTable() As clsDtCalendar
        ' Returns a new table that the caller owns; it is not disposed here. An empty Calendar
        ' table gives an empty table, not Nothing. Rows come back in no defined order.
        Using objTrace = New TraceObject
            Dim dtTable As clsDtCalendar

            Try
                'construct command string
                Dim strSqlCommand As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"

                'connect to database
                Using scConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    'construct command
                    Using scCommand = New SqlCommand(strSqlCommand, scConnection)
                        scCommand.CommandTimeout = 60 '60 second timeout

                        'construct data adapter
                        Using sdaAdapter = New SqlDataAdapter(scCommand)
                            'fill datatable
                            dtTable = New clsDtCalendar()
                            sdaAdapter.Fill(dtTable)
                        End Using 'sdaAdapter
                    End Using 'scCommand

                    'tidy up
                    scConnection.Close()

                End Using 'scConnection

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCalendar.GetDataTable: Error retrieving data from table ""Calendar"": " & ex.Message, ex)

            End Try

            Return dtTable
        End Using 'objTrace
    End Function

    ''' <summary>Returns a DataTable object containing all records from the Calendar table. </summary>
    ''' <param name="strOrderBy">Name of column(s) to order the resulting DataTable by</param>
    ''' <returns>DataTable</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtCalendar
        ' strOrderBy is appended as SQL text, not as a parameter, so it must be a valid column
        ' list such as "[CalendarDate] DESC, [Name]".
        Using objTrace = New TraceObject
            Dim dtTable As clsDtCalendar

            Try
                'construct command string
                Dim strSqlCommand As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'connect to database
                Using scConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    'construct command
                    Using scCommand = New SqlCommand(strSqlCommand, scConnection)
                        scCommand.CommandTimeout = 60 '60 second timeout

                        'construct data adapter
                        Using sdaAdapter = New SqlDataAdapter(scCommand)
                            'fill datatable
                            dtTable = New clsDtCalendar()
                            sdaAdapter.Fill(dtTable)
                        End Using 'sdaAdapter
                    End Using 'scCommand

                    'tidy up
                    scConnection.Close()

                End Using 'scConnection

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCalendar.GetDataTable: Error retrieving data from table ""Calendar"": " & ex.Message, ex)

            End Try

            Return dtTable
        End Using 'objTrace
    End Function

    ''' <summary>Returns a DataTable object containing records from the Calendar table. </summary>
    ''' <param name="aspParams">An array of SqlParameter objects</param>
    ''' <returns>DataTable</returns>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As clsDtCalendar
        ' Same equality rules as the parameter overload of GetDataRow, but every matching row is
        ' kept. With no parameters all rows are returned, in no defined order. A DBNull value
        ' matches nothing.
        Using objTrace = New TraceObject
            Dim dtTable As clsDtCalendar

            Try
                'construct command string
                Dim strSqlCommand As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"
                Dim listWhere As New List(Of String)
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    'note: assumes column name is identical to parameter name
                    listWhere.Add("[" & sp.ParameterName.Trim("@") & "] = " & sp.ParameterName)
                Next 'sp
                If listWhere.Count > 0 Then
                    strSqlCommand &= " WHERE " & Join(listWhere.ToArray(), " AND ")
                End If

                'connect to database
                Using scConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    'construct command
                    Using scCommand = New SqlCommand(strSqlCommand, scConnection)
                        scCommand.CommandTimeout = 60 '60 second timeout

                        'assign parameters
                        scCommand.Parameters.AddRange(aspParams)

                        'construct data adapter
                        Using sdaAdapter = New SqlDataAdapter(scCommand)
                            'fill datatable
                            dtTable = New clsDtCalendar()
                            sdaAdapter.Fill(dtTable)
                        End Using 'sdaAdapter
                    End Using 'scCommand

                    'tidy up
                    scConnection.Close()

                End Using 'scConnection

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCalendar.GetDataTable: Error retrieving data from table ""Calendar"": " & ex.Message, ex)

            End Try

            Return dtTable
        End Using 'objTrace
    End Function

    ''' <summary>Returns a DataTable object containing records from the Calendar table. </summary>
    ''' <param name="strOrderBy">Name of column(s) to order the resulting DataTable by</param>
    ''' <param name="aspParams">An array of SqlParameter objects</param>
    ''' <returns>DataTable</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtCalendar
        ' Combines the equality filter with strOrderBy. The filter parameters are values, while
        ' strOrderBy is inserted as SQL text and must be a valid column list.
        Using objTrace = New TraceObject
            Dim dtTable As clsDtCalendar

            Try
                'construct command string
                Dim strSqlCommand As String = "SELECT [CalendarID], [CalendarDate], [Name], [IsPublicHoliday] FROM [Calendar]"
                Dim listWhere As New List(Of String)
                For Each sp As SqlParameter In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    'note: assumes column name is identical to parameter name
                    listWhere.Add("[" & sp.ParameterName.Trim("@") & "] = " & sp.ParameterName)
                Next 'sp
                If listWhere.Count > 0 Then
                    strSqlCommand &= " WHERE " & Join(listWhere.ToArray(), " AND ")
                End If
                ' ORDER BY must follow WHERE in the statement, so it is appended after the filter.
                strSqlCommand &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'connect to database
                Using scConnection = New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    'construct command
                    Using scCommand = New SqlCommand(strSqlCommand, scConnection)
                        scCommand.CommandTimeout = 60 '60 second timeout

                        'assign parameters
                        scCommand.Parameters.AddRange(aspParams)

                        'construct data adapter
                        Using sdaAdapter = New SqlDataAdapter(scCommand)
                            'fill datatable
                            dtTable = New clsDtCalendar()
                            sdaAdapter.Fill(dtTable)
                        End Using 'sdaAdapter
                    End Using 'scCommand

                    'tidy up
                    scConnection.Close()

                End Using 'scConnection

            Catch ex As System.Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbCalendar.GetDataTable: Error retrieving data from table ""Calendar"": " & ex.Message, ex)

            End Try

            Return dtTable
        End Using 'objTrace
    End Function


#End Region '"GetDataTable"


End Class

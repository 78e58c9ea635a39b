' Reads rows of the GiftCardLog table through SqlClient and returns them as the typed
' clsDsGiftCardLog dataset, a clsDtGiftCardLog table or a single clsDrGiftCardLog row. The dataset
' methods open and close their own connection from g_strConnectionString, while the table and row
' methods run on a connection the caller owns. Filtered variants turn each SqlParameter name into
' a column test joined with AND, using LIKE for string values in the Like variants. Sort variants
' append an ORDER BY that CheckGiftCardLogOrderBy must accept first. Every method traces failures
' through TraceObject, rethrows thread aborts unchanged and wraps any other error in an
' ApplicationException whose inner exception is the original.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbGiftCardLog
#Region "Methods - Internal Shared - Get Records"

    ''' <summary>
    ''' Returns the rows whose GiftCardLogID equals the given GUID, sorted by strOrderBy, in a new
    ''' dataset read over a connection this method opens itself. Because the filter is on one ID,
    ''' the sort only changes the result when several rows share that ID.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, guidGiftCardLogID As System.Guid) As clsDsGiftCardLog
        ' The TraceObject spans the whole Try, so both catch blocks can report through it before
        ' it is disposed.
        Using objTrace As New TraceObject

        Try
            ' The ORDER BY text is concatenated into the SQL rather than bound as a parameter, so
            ' it is checked before the statement is built; a rejected clause throws inside the Try
            ' and reaches the caller wrapped by the general catch below.
            CheckGiftCardLogOrderBy(strOrderBy)
            Dim strSQL As String = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog] WHERE [GiftCardLogID] = @GiftCardLogID" & " ORDER BY " & strOrderBy

            ' The connection belongs to this method and is released by the Using when the block
            ' ends, even if Fill throws.
            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    ' Sixty seconds per command, twice the SqlCommand default of 30.
                    scCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the .NET value, so the System.Guid is
                    ' sent as a uniqueidentifier.
                    scCommand.Parameters.AddWithValue("@GiftCardLogID", guidGiftCardLogID)

                    Using sdaGiftCardLogTableAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        ' Assigning to the function name sets the return value; the dataset exists
                        ' before Fill runs, so a query with no matches still returns an empty
                        ' dataset rather than Nothing.
                        GetDataSetSort = New clsDsGiftCardLog
                        ' Filling by the name "GiftCardLog" puts the rows into the dataset table
                        ' of that name; if the dataset had no table by that name, Fill would add
                        ' one.
                        sdaGiftCardLogTableAdapter.Fill(GetDataSetSort, "GiftCardLog")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch exThreadAbortException As System.Threading.ThreadAbortException
            ' Thread aborts are traced and rethrown as they are, not wrapped, so code that handles
            ' ThreadAbortException still sees that type.
            objTrace.Exception(exThreadAbortException)
            Throw
        Catch exException As Exception
            objTrace.Exception(exException)
            ' Any other failure, such as a SQL error or a rejected ORDER BY, is wrapped with the
            ' table name and the original message, and the original remains available as
            ' InnerException.
            Throw New ApplicationException("clsDbGiftCardLog.GetDataSet: Error retrieving data from table ""GiftCardLog"": " & _
                exException.Message, exException)
        End Try

        End Using
    End Function

    ''' <summary>
    ''' Fetches the rows for one GiftCardLogID into a new dataset over its own connection, with no
    ''' sort; zero matches give an empty table, not Nothing.
    ''' </summary>
    Friend Shared Function GetRecord(guidGiftCardLogID As System.Guid) As clsDsGiftCardLog
        Using objTrace As New TraceObject

        Try
            Dim strSQL As String = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog] WHERE [GiftCardLogID] = @GiftCardLogID"

            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@GiftCardLogID", guidGiftCardLogID)

                    Using sdaGiftCardLogTableAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        GetRecord = New clsDsGiftCardLog
                        sdaGiftCardLogTableAdapter.Fill(GetRecord, "GiftCardLog")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch exThreadAbortException As System.Threading.ThreadAbortException
            objTrace.Exception(exThreadAbortException)
            Throw
        Catch exException As Exception
            objTrace.Exception(exException)
            Throw New ApplicationException("clsDbGiftCardLog.GetRecord: Error retrieving data from table ""GiftCardLog"": " & _
                exException.Message, exException)
        End Try

        End Using
    End Function

    ''' <summary>
    ''' Builds an equality filter from the given parameters, one column per parameter, and returns
    ''' the matches in a new dataset read over its own connection.
    ''' </summary>
    Friend Shared Function GetRecord(ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDsGiftCardLog
        Using objTrace As New TraceObject

        Try
            Dim arlWhereClauses As New System.Collections.Generic.List(Of String)
            Dim strSQL As String = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

            For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                ' Each name must start with '@' because the same name serves as the SQL
                ' placeholder and, once stripped, as the column name; a bad name throws inside the
                ' Try and ends up wrapped by the general catch.
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                ' Trim removes '@' from both ends, so "@GiftCardID" yields "[GiftCardID] =
                ' @GiftCardID"; the parameter name must therefore match a GiftCardLog column, or
                ' the server rejects the query.
                arlWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
            Next

            ' With no parameters the list is empty, no WHERE is added and the whole table is
            ' returned.
            If arlWhereClauses.Count > 0 Then
                ' Two parameters @GiftCardID and @Operation give " WHERE [GiftCardID] =
                ' @GiftCardID AND [Operation] = @Operation".
                strSQL &= " WHERE " & Join(arlWhereClauses.ToArray, " AND ")
            End If

            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The caller's own parameter objects are attached, so their values and types
                    ' decide how each placeholder is bound; a SqlParameter that already belongs to
                    ' another command's collection cannot be added here.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaGiftCardLogTableAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        GetRecord = New clsDsGiftCardLog
                        sdaGiftCardLogTableAdapter.Fill(GetRecord, "GiftCardLog")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch exThreadAbortException As System.Threading.ThreadAbortException
            objTrace.Exception(exThreadAbortException)
            Throw
        Catch exException As Exception
            objTrace.Exception(exException)
            Throw New ApplicationException("clsDbGiftCardLog.GetRecord: Error retrieving data from table ""GiftCardLog"": " & _
                exException.Message, exException)
        End Try

        End Using
    End Function

    Friend Shared Function GetRecordLike(ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDsGiftCardLog
        Using objTrace As New TraceObject

        Try
            Dim arlWhereClauses As New System.Collections.Generic.List(Of String)
            Dim strSQL As String = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

            For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                ' Only the runtime type of Value decides the operator: a String means LIKE, while
                ' a Guid, number, date, Nothing or DBNull keeps an equality test. Characters such
                ' as % and _ inside a string value act as wildcards.
                If TypeOf spParam.Value Is String Then
                    arlWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                Else
                    arlWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                End If
            Next

            If arlWhereClauses.Count > 0 Then
                strSQL &= " WHERE " & Join(arlWhereClauses.ToArray, " AND ")
            End If

            Using scConnection As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                scConnection.Open()

                Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' As in GetRecord, the caller's parameter objects are attached to this command
                    ' as they are.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaGiftCardLogTableAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                        ' A new, empty dataset comes back when no row matches the patterns.
                        GetRecordLike = New clsDsGiftCardLog
                        sdaGiftCardLogTableAdapter.Fill(GetRecordLike, "GiftCardLog")
                    End Using
                End Using
                scConnection.Close()
            End Using
        Catch exThreadAbortException As System.Threading.ThreadAbortException
            objTrace.Exception(exThreadAbortException)
            Throw
        Catch exException As Exception
            objTrace.Exception(exException)
            Throw New ApplicationException("clsDbGiftCardLog.GetRecord: Error retrieving data from table ""GiftCardLog"": " & _
                exException.Message, exException)
        End Try

        End Using
    End Function

#End Region
#Region "Methods - Internal Shared - Get Data Rows"

    ''' <summary>
    ''' Runs an unfiltered SELECT on the caller's connection and returns only the first row read, or
    ''' Nothing when the table is empty.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As System.Data.SqlClient.SqlConnection) As clsDrGiftCardLog
        Using objTrace As New TraceObject

        ' Preset to Nothing so that an empty result, where the If below is skipped, returns
        ' Nothing explicitly.
        GetDataRow = Nothing

        Try
            Dim strSQL As String = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

            ' The command uses the caller's connection, and this method never opens, closes or
            ' disposes it; SqlDataAdapter.Fill opens a closed connection itself and closes it
            ' again afterwards, and it leaves an open one open.
            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.CommandTimeout = 60

                Using sdaGiftCardLogTableAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    Using dtGiftCardLog As New clsDtGiftCardLog
                        ' Every matching row is read into the table even though only one is
                        ' returned.
                        sdaGiftCardLogTableAdapter.Fill(dtGiftCardLog)

                        If dtGiftCardLog.Rows.Count > 0 Then
                            ' The cast relies on clsDtGiftCardLog creating its rows as
                            ' clsDrGiftCardLog. With no ORDER BY, the server decides which row
                            ' comes first, and the returned row still belongs to the table created
                            ' here.
                            GetDataRow = CType(dtGiftCardLog.Rows(0), clsDrGiftCardLog)
                        End If
                    End Using
                End Using
            End Using
        Catch exThreadAbortException As System.Threading.ThreadAbortException
            objTrace.Exception(exThreadAbortException)
            Throw
        Catch exException As Exception
            objTrace.Exception(exException)
            Throw New ApplicationException("clsDbGiftCardLog.GetDataRow: Error retrieving data from table ""GiftCardLog"": " & _
                exException.Message, exException)
        End Try

        End Using
    End Function

    ''' <summary>
    ''' Returns the first row from the unfiltered lookup, now filtered by one equality test per
    ''' parameter as in GetRecord; no parameters means the first row of the whole table.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As System.Data.SqlClient.SqlConnection, ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDrGiftCardLog
        Using objTrace As New TraceObject

        GetDataRow = Nothing

        Try
            Dim arlWhereClauses As New System.Collections.Generic.List(Of String)
            Dim strSQL As String = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

            For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                ' The stripped parameter name becomes the bracketed column, so "@Operation"
                ' becomes "[Operation] = @Operation".
                arlWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
            Next

            If arlWhereClauses.Count > 0 Then
                strSQL &= " WHERE " & Join(arlWhereClauses.ToArray, " AND ")
            End If

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.CommandTimeout = 60
                scCommand.Parameters.AddRange(aspParams)

                Using sdaGiftCardLogTableAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    Using dtGiftCardLog As New clsDtGiftCardLog
                        sdaGiftCardLogTableAdapter.Fill(dtGiftCardLog)

                        ' If several rows match, only the first is returned and the rest are
                        ' dropped; if none match, the Nothing set above is returned.
                        If dtGiftCardLog.Rows.Count > 0 Then
                            GetDataRow = CType(dtGiftCardLog.Rows(0), clsDrGiftCardLog)
                        End If
                    End Using
                End Using
            End Using
        Catch exThreadAbortException As System.Threading.ThreadAbortException
            objTrace.Exception(exThreadAbortException)
            Throw
        Catch exException As Exception
            objTrace.Exception(exException)
            Throw New ApplicationException("clsDbGiftCardLog.GetDataRow: Error retrieving data from table ""GiftCardLog"": " & _
                exException.Message, exException)
        End Try

        End Using
    End Function

    ''' <summary>
    ''' Combines the first-row lookup with the Like filter: string values use LIKE and others use
    ''' equality, so a pattern such as "%Mall%" returns the first matching row or Nothing.
    ''' </summary>
    Friend Shared Function GetDataRowLike(scConnection As System.Data.SqlClient.SqlConnection, ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDrGiftCardLog
        Using objTrace As New TraceObject

        GetDataRowLike = Nothing

        Try
            Dim arlWhereClauses As New System.Collections.Generic.List(Of String)
            Dim strSQL As String = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

            For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                If TypeOf spParam.Value Is String Then
                    arlWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                Else
                    arlWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                End If
            Next

            If arlWhereClauses.Count > 0 Then
                strSQL &= " WHERE " & Join(arlWhereClauses.ToArray, " AND ")
            End If

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.CommandTimeout = 60
                ' Placeholders in the built SQL are bound from these same objects, so every name
                ' used in a clause has a value here.
                scCommand.Parameters.AddRange(aspParams)

                Using sdaGiftCardLogTableAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    Using dtGiftCardLog As New clsDtGiftCardLog
                        sdaGiftCardLogTableAdapter.Fill(dtGiftCardLog)

                        If dtGiftCardLog.Rows.Count > 0 Then
                            GetDataRowLike = CType(dtGiftCardLog.Rows(0), clsDrGiftCardLog)
                        End If
                    End Using
                End Using
            End Using
        Catch exThreadAbortException As System.Threading.ThreadAbortException
            objTrace.Exception(exThreadAbortException)
            Throw
        Catch exException As Exception
            objTrace.Exception(exException)
            Throw New ApplicationException("clsDbGiftCardLog.GetDataRow: Error retrieving data from table ""GiftCardLog"": " & _
                exException.Message, exException)
        End Try

        End Using
    End Function

    ''' <summary>
    ''' Looks up one log entry by GiftCardLogID on the caller's connection and returns Nothing when
    ''' no row has that ID.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As System.Data.SqlClient.SqlConnection, guidGiftCardLogID As System.Guid) As clsDrGiftCardLog
        Using objTrace As New TraceObject

        GetDataRow = Nothing

        Try
            Dim strSQL As String = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog] WHERE [GiftCardLogID] = @GiftCardLogID"

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.CommandTimeout = 60
                ' The GUID goes in as a parameter, so only the fixed statement text is sent with
                ' it.
                scCommand.Parameters.AddWithValue("@GiftCardLogID", guidGiftCardLogID)

                Using sdaGiftCardLogTableAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    Using dtGiftCardLog As New clsDtGiftCardLog
                        sdaGiftCardLogTableAdapter.Fill(dtGiftCardLog)

                        If dtGiftCardLog.Rows.Count > 0 Then
                            GetDataRow = CType(dtGiftCardLog.Rows(0), clsDrGiftCardLog)
                        End If
                    End Using
                End Using
            End Using
        Catch exThreadAbortException As System.Threading.ThreadAbortException
            objTrace.Exception(exThreadAbortException)
            Throw
        Catch exException As Exception
            objTrace.Exception(exException)
            Throw New ApplicationException("clsDbGiftCardLog.GetDataRow: Error retrieving data from table ""GiftCardLog"": " & _
                exException.Message, exException)
        End Try

        End Using
    End Function

#End Region
#Region "Methods - Internal Shared - Get Data Tables"

    ''' <summary>
    ''' Loads every GiftCardLog row into a new typed table on the caller's connection, with no
    ''' filter or sort.
    ''' </summary>
    Friend Shared Function GetDataTable(scConnection As System.Data.SqlClient.SqlConnection) As clsDtGiftCardLog
        Using objTrace As New TraceObject

        Try
            Dim strSQL As String = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.CommandTimeout = 60

                Using sdaGiftCardLogTableAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    ' The table is created inside the Try, so on failure no table is returned and
                    ' the wrapped exception is thrown instead.
                    GetDataTable = New clsDtGiftCardLog()
                    sdaGiftCardLogTableAdapter.Fill(GetDataTable)
                End Using
            End Using
        Catch exThreadAbortException As System.Threading.ThreadAbortException
            objTrace.Exception(exThreadAbortException)
            Throw
        Catch exException As Exception
            objTrace.Exception(exException)
            Throw New ApplicationException("clsDbGiftCardLog.GetDataTable: Error retrieving data from table ""GiftCardLog"": " & _
                exException.Message, exException)
        End Try

        End Using
    End Function

    ''' <summary>
    ''' Loads all rows sorted by strOrderBy on the caller's connection; for example, "TimestampUTC
    ''' DESC" makes the statement end with " ORDER BY TimestampUTC DESC".
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As System.Data.SqlClient.SqlConnection) As clsDtGiftCardLog
        Using objTrace As New TraceObject

        Try
            ' Checked before the SQL is built, so a rejected clause never reaches the server.
            CheckGiftCardLogOrderBy(strOrderBy)
            Dim strSQL As String = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]" & " ORDER BY " & strOrderBy

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.CommandTimeout = 60

                Using sdaGiftCardLogTableAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    GetDataTableSort = New clsDtGiftCardLog()
                    sdaGiftCardLogTableAdapter.Fill(GetDataTableSort)
                End Using
            End Using
        Catch exThreadAbortException As System.Threading.ThreadAbortException
            objTrace.Exception(exThreadAbortException)
            Throw
        Catch exException As Exception
            objTrace.Exception(exException)
            Throw New ApplicationException("clsDbGiftCardLog.GetDataTable: Error retrieving data from table ""GiftCardLog"": " & _
                exException.Message, exException)
        End Try

        End Using
    End Function

    Friend Shared Function GetDataTable(scConnection As System.Data.SqlClient.SqlConnection, ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDtGiftCardLog
        Using objTrace As New TraceObject

        Try
            Dim arlWhereClauses As New System.Collections.Generic.List(Of String)
            Dim strSQL As String = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

            For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                arlWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
            Next

            If arlWhereClauses.Count > 0 Then
                strSQL &= " WHERE " & Join(arlWhereClauses.ToArray, " AND ")
            End If

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.CommandTimeout = 60
                scCommand.Parameters.AddRange(aspParams)

                Using sdaGiftCardLogTableAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    GetDataTable = New clsDtGiftCardLog()
                    sdaGiftCardLogTableAdapter.Fill(GetDataTable)
                End Using
            End Using
        Catch exThreadAbortException As System.Threading.ThreadAbortException
            objTrace.Exception(exThreadAbortException)
            Throw
        Catch exException As Exception
            objTrace.Exception(exException)
            Throw New ApplicationException("clsDbGiftCardLog.GetDataTable: Error retrieving data from table ""GiftCardLog"": " & _
                exException.Message, exException)
        End Try

        End Using
    End Function

    ''' <summary>
    ''' Loads a table that is filtered by equality and sorted; the filter is built the same way as
    ''' in GetDataTable, and the checked ORDER BY is added after it.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As System.Data.SqlClient.SqlConnection, ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDtGiftCardLog
        Using objTrace As New TraceObject

        Try
            Dim arlWhereClauses As New System.Collections.Generic.List(Of String)
            Dim strSQL As String = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

            For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                arlWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
            Next

            If arlWhereClauses.Count > 0 Then
                strSQL &= " WHERE " & Join(arlWhereClauses.ToArray, " AND ")
            End If

            ' The check runs after the WHERE loop, so a bad parameter name is reported before a
            ' bad sort clause.
            CheckGiftCardLogOrderBy(strOrderBy)
            ' ORDER BY must follow WHERE in the statement, so it is appended last; with
            ' @GiftCardID and "TimestampUTC DESC", the SQL ends with " WHERE [GiftCardID] =
            ' @GiftCardID ORDER BY TimestampUTC DESC".
            strSQL &= " ORDER BY " & strOrderBy
            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.CommandTimeout = 60
                scCommand.Parameters.AddRange(aspParams)

                Using sdaGiftCardLogTableAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    GetDataTableSort = New clsDtGiftCardLog()
                    sdaGiftCardLogTableAdapter.Fill(GetDataTableSort)
                End Using
            End Using
        Catch exThreadAbortException As System.Threading.ThreadAbortException
            objTrace.Exception(exThreadAbortException)
            Throw
        Catch exException As Exception
            objTrace.Exception(exException)
            Throw New ApplicationException("clsDbGiftCardLog.GetDataTable: Error retrieving data from table ""GiftCardLog"": " & _
                exException.Message, exException)
        End Try

        End Using
    End Function

    ''' <summary>
    ''' Table form of the Like filter: string values use LIKE and other values equality, all joined
    ''' with AND and not sorted, returned as a new table read on the caller's connection.
    ''' </summary>
    Friend Shared Function GetDataTableLike(scConnection As System.Data.SqlClient.SqlConnection, ParamArray aspParams As System.Data.SqlClient.SqlParameter()) As clsDtGiftCardLog
        Using objTrace As New TraceObject

        Try
            Dim arlWhereClauses As New System.Collections.Generic.List(Of String)
            Dim strSQL As String = "SELECT [GiftCardLogID], [GiftCardID], [TimestampUTC], [Operation], [AmountAdded], [AmountDeducted], [NewBalance], [SiteName] FROM [GiftCardLog]"

            For Each spParam As System.Data.SqlClient.SqlParameter In aspParams
                If Not spParam.ParameterName.StartsWith("@") Then
                    Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                End If
                If TypeOf spParam.Value Is String Then
                    arlWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                Else
                    arlWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                End If
            Next

            If arlWhereClauses.Count > 0 Then
                strSQL &= " WHERE " & Join(arlWhereClauses.ToArray, " AND ")
            End If

            Using scCommand As New System.Data.SqlClient.SqlCommand(strSQL, scConnection)
                scCommand.CommandTimeout = 60
                ' Each parameter added here must carry the same name that was written into its
                ' clause above, or the server reports an undeclared variable.
                scCommand.Parameters.AddRange(aspParams)

                Using sdaGiftCardLogTableAdapter As New System.Data.SqlClient.SqlDataAdapter(scCommand)
                    GetDataTableLike = New clsDtGiftCardLog()
                    ' No matches leave the new table empty rather than returning Nothing.
                    sdaGiftCardLogTableAdapter.Fill(GetDataTableLike)
                End Using
            End Using
        Catch exThreadAbortException As System.Threading.ThreadAbortException
            objTrace.Exception(exThreadAbortException)
            Throw
        Catch exException As Exception
            objTrace.Exception(exException)
            Throw New ApplicationException("clsDbGiftCardLog.GetDataTable: Error retrieving data from table ""GiftCardLog"": " & _
                exException.Message, exException)
        End Try

        End Using
    End Function

#End Region

    ''' <summary>
    ''' Throws unless strOrderBy is a comma-separated list of column references, each optionally
    ''' followed by ASC or DESC; Nothing or an empty string is rejected because at least one column
    ''' is required.
    ''' </summary>
    Private Shared Sub CheckGiftCardLogOrderBy(strOrderBy As String)
        ' A column reference is an optional bare or bracketed qualifier ending in '.', then a bare
        ' or bracketed word of letters, digits or underscores, then optionally whitespace plus ASC
        ' or DESC. Names with spaces, functions and expressions do not match.
        Const strColumn As String = "(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?"
        ' The pattern is anchored at both ends, so the whole string must match, and IgnoreCase
        ' lets "desc" pass. "[TimestampUTC] DESC, GiftCardLog.NewBalance" passes, while
        ' "NewBalance + 1" fails on the '+'; whether the columns exist is left to the server.
        If strOrderBy Is Nothing OrElse Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, _
            "^\s*" & strColumn & "\s*(,\s*" & strColumn & "\s*)*$", _
            System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
            ' Callers that reach this inside their Try see this message again, wrapped in their
            ' own ApplicationException.
            Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If
    End Sub

End Class

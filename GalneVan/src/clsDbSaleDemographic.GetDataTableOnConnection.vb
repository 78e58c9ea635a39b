' Reads rows of the SaleDemographic table into the typed dataset, table and row classes, selecting
' the same five columns in every query. Each query method builds its SELECT text, may add a WHERE
' clause that pairs bracketed column names with caller-supplied SqlParameters (equality, or LIKE
' for String values in the Like variants), may append an ORDER BY text that SafeOrderBy has
' accepted, and then fills through a SqlDataAdapter. Methods without a connection argument open
' and close their own connection from g_strConnectionString and return a clsDsSaleDemographic. The
' others run on the caller's connection and return the whole clsDtSaleDemographic or only its
' first row, with Nothing when no row matches. Each query method runs inside a TraceObject scope
' and passes any exception to it. A ThreadAbortException is rethrown unchanged, and every other
' exception is wrapped in an ApplicationException that keeps the original as its inner exception.
Partial Public NotInheritable Class clsDbSaleDemographic
    '-------------------------------------------------------------------------------
    Friend Shared Function GetDataSetSort(
        ByVal strOrderBy As String,
        ByVal intSaleDemographicID As Integer) _
        As clsDsSaleDemographic
        '-------------------------------------------------------------------------------
        ' Purpose:  Returns the all fields for a row of data.
        '  Inputs:  strOrderBy.
        '  Inputs:  intSaleDemographicID
        ' Outputs:  clsDsSaleDemographic.
        '-------------------------------------------------------------------------------

        Using clsTrace As New modPerformance.TraceObject()

            ' Loads the rows whose SaleDemographicID equals intSaleDemographicID into a new
            ' clsDsSaleDemographic, sorted by strOrderBy, over a connection this method opens and
            ' closes itself. Any failure reaches the caller as an ApplicationException whose inner
            ' exception is the original, including a sort text that SafeOrderBy rejects.
            Try
                ' Column names cannot be sent as SQL parameters, so the sort text is concatenated
                ' only after SafeOrderBy has matched it, while the ID stays a parameter. For
                ' example, "Age DESC, Gender" gives "... WHERE [SaleDemographicID] =
                ' @SaleDemographicID ORDER BY Age DESC, Gender".
                Dim strSQL As String = _
                     "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] " & _
                     "FROM [SaleDemographic] " & _
                     "WHERE [SaleDemographicID] = @SaleDemographicID ORDER BY " + SafeOrderBy(strOrderBy)

                ' The Using block disposes the connection even when Open or Fill throws. The
                ' explicit Close further down therefore runs only on the success path.
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        ' CommandTimeout is counted in seconds. Every query in this class allows
                        ' 60 seconds, instead of the SqlCommand default of 30.
                        scCommand.CommandTimeout = 60
                        ' AddWithValue takes the parameter's SQL type from the Integer argument,
                        ' so the ID is sent as an integer value rather than as text.
                        scCommand.Parameters.AddWithValue("@SaleDemographicID", intSaleDemographicID)

                        Using sdaSqlAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            ' The dataset is created before Fill, so the function returns a
                            ' dataset even when no row matches. Fill puts the rows into the table
                            ' named "SaleDemographic" within it.
                            GetDataSetSort = New clsDsSaleDemographic()
                            sdaSqlAdapter.Fill(GetDataSetSort, "SaleDemographic")
                        End Using
                    End Using
                    ' Closing here and disposing at End Using both release the connection. An
                    ' exception skips this line and leaves the release to the Using block.
                    scConnection.Close()
                End Using
            Catch thePossibleException As Threading.ThreadAbortException
                ' The abort is logged and rethrown as itself, so the general handler below never
                ' wraps it. The runtime would raise a ThreadAbortException again at the end of the
                ' catch in any case.
                clsTrace.Exception(thePossibleException)
                Throw
            Catch excError As Exception
                clsTrace.Exception(excError)
                ' Every other exception is logged and replaced by an ApplicationException whose
                ' message prefixes the original text. Its InnerException keeps the original
                ' exception with its stack trace.
                Throw New ApplicationException("clsDbSaleDemographic.GetDataSet: Error retrieving data from table ""SaleDemographic"": " & excError.Message, excError)
            End Try
        End Using
    End Function

    '-------------------------------------------------------------------------------
    Friend Shared Function GetRecord(ByVal intSaleDemographicID As Integer) As clsDsSaleDemographic
        '-------------------------------------------------------------------------------
        ' Purpose:  Returns the all fields for a row of data.
        '  Inputs:  intSaleDemographicID.
        ' Outputs:  clsDsSaleDemographic.
        '-------------------------------------------------------------------------------

        Using clsTrace As New modPerformance.TraceObject()

            ' Runs the same keyed query as GetDataSetSort, without an ORDER BY, over its own
            ' connection. When no row has the ID, the returned dataset holds an empty
            ' "SaleDemographic" table rather than being Nothing.
            Try
                Dim strSQL As String = _
                     "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] " & _
                     "FROM [SaleDemographic] " & _
                     "WHERE [SaleDemographicID] = @SaleDemographicID"

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@SaleDemographicID", intSaleDemographicID)

                        Using sdaSqlAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            GetRecord = New clsDsSaleDemographic()
                            sdaSqlAdapter.Fill(GetRecord, "SaleDemographic")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch thePossibleException As Threading.ThreadAbortException
                clsTrace.Exception(thePossibleException)
                Throw
            Catch excError As Exception
                clsTrace.Exception(excError)
                Throw New ApplicationException("clsDbSaleDemographic.GetRecord: Error retrieving data from table ""SaleDemographic"": " & excError.Message, excError)
            End Try
        End Using
    End Function


    '-------------------------------------------------------------------------------
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSaleDemographic
        '-------------------------------------------------------------------------------
        ' Purpose:  Returns the all fields for a row of data.
        ' Returned: clsDsSaleDemographic.
        '-------------------------------------------------------------------------------

        Using clsTrace As New modPerformance.TraceObject()

            ' Builds an AND-ed equality filter from the parameters and loads the matching rows
            ' into a new dataset over its own connection. With no parameters the WHERE clause is
            ' left out and every row of the table is loaded.
            Try
                Dim asbFilter As New List(Of String)

                Dim strSQL As String = _
                     "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] " & _
                     "FROM [SaleDemographic]"

                ' Each parameter's name without its '@' becomes the column name, and the parameter
                ' itself supplies the value, so "@SaleID" with value 7 yields "[SaleID] =
                ' @SaleID". A name that is not a column of SaleDemographic makes the server reject
                ' the query, and that error is wrapped like any other.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' The '@' check runs before any SQL is sent. Because it throws inside the Try,
                    ' its ApplicationException reaches the caller wrapped in a second
                    ' ApplicationException from the general handler.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Trim removes '@' characters from both ends of the name, so "@Age" becomes
                    ' "[Age]".
                    asbFilter.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If asbFilter.Count > 0 Then
                    ' Conditions are joined in the order the parameters were passed. For example,
                    ' "@SaleID" and "@Gender" produce " WHERE [SaleID] = @SaleID AND [Gender] =
                    ' @Gender".
                    strSQL += " WHERE " & String.Join(" AND ", asbFilter.ToArray)
                End If

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The caller's parameter objects are added as they are. A SqlParameter can
                        ' belong to only one parameter collection, so each call needs parameters
                        ' that no other command already holds.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaSqlAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            GetRecord = New clsDsSaleDemographic()
                            sdaSqlAdapter.Fill(GetRecord, "SaleDemographic")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch thePossibleException As Threading.ThreadAbortException
                clsTrace.Exception(thePossibleException)
                Throw
            Catch excError As Exception
                clsTrace.Exception(excError)
                Throw New ApplicationException("clsDbSaleDemographic.GetRecord: Error retrieving data from table ""SaleDemographic"": " & excError.Message, excError)
            End Try
        End Using
    End Function

    '-------------------------------------------------------------------------------
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSaleDemographic
        '-------------------------------------------------------------------------------
        ' Purpose:  Returns the all fields for a row of data.
        ' Returned: clsDsSaleDemographic.
        '-------------------------------------------------------------------------------

        Using clsTrace As New modPerformance.TraceObject()

            ' Works like the parameter overload of GetRecord, except that a parameter whose Value
            ' is a String is compared with LIKE, so the caller's wildcards take effect. For
            ' example, "@Gender" = "F%" yields "[Gender] LIKE @Gender", while an Integer "@SaleID"
            ' = 7 still yields "[SaleID] = @SaleID".
            Try

                Dim asbFilter As New List(Of String)

                Dim strSQL As String = _
                     "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] " & _
                     "FROM [SaleDemographic]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The choice depends on the runtime type of Value alone. Nothing, DBNull and
                    ' numbers are not Strings, so they always take the equality branch.
                    If (TypeOf spParam.Value Is String) Then
                        asbFilter.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        asbFilter.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If asbFilter.Count > 0 Then
                    strSQL += " WHERE " & String.Join(" AND ", asbFilter.ToArray)
                End If

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaSqlAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            GetRecordLike = New clsDsSaleDemographic()
                            sdaSqlAdapter.Fill(GetRecordLike, "SaleDemographic")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch thePossibleException As Threading.ThreadAbortException
                clsTrace.Exception(thePossibleException)
                Throw
            Catch excError As Exception
                clsTrace.Exception(excError)
                Throw New ApplicationException("clsDbSaleDemographic.GetRecord: Error retrieving data from table ""SaleDemographic"": " & excError.Message, excError)
            End Try
        End Using
    End Function

    '-------------------------------------------------------------------------------
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection) As clsDrSaleDemographic
        '-------------------------------------------------------------------------------
        ' Purpose:  Returns the all fields for a row of data.
        '  Inputs:  none.
        ' Outputs:  clsDrSaleDemographic.
        '-------------------------------------------------------------------------------

        Using clsTrace As New modPerformance.TraceObject()
            ' drReturn stays Nothing unless a row is read, so an empty result returns Nothing
            ' instead of raising an error.
            Dim drReturn As clsDrSaleDemographic = Nothing

            Try
                ' There is no WHERE or ORDER BY, so every row is read and only the first one the
                ' server returns is kept. Without a sort, which row comes first is up to the
                ' server.
                Dim strSQL As String = _
                     "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] " & _
                     "FROM [SaleDemographic]"

                ' This overload uses the caller's connection and neither opens nor closes it.
                ' SqlDataAdapter.Fill opens a closed connection for the fill and closes it again
                ' afterwards, but leaves an already open connection open.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    Using sdaSqlAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' The rows go into a typed clsDtSaleDemographic, whose rows are of the
                        ' typed row class, so the DirectCast of Rows(0) below succeeds.
                        Using dtTable As New clsDtSaleDemographic()
                            sdaSqlAdapter.Fill(dtTable)

                            If dtTable.Rows.Count > 0 Then
                                drReturn = DirectCast(dtTable.Rows(0), clsDrSaleDemographic)
                            End If
                        End Using
                    End Using
                End Using
            Catch thePossibleException As Threading.ThreadAbortException
                clsTrace.Exception(thePossibleException)
                Throw
            Catch excError As Exception
                clsTrace.Exception(excError)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataRow: Error retrieving data from table ""SaleDemographic"": " & excError.Message, excError)
            End Try

            ' Assigned after the Try, so this line is reached only when the fill succeeded,
            ' because both catch branches throw.
            GetDataRow = drReturn
        End Using
    End Function

    '-------------------------------------------------------------------------------
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrSaleDemographic
        '-------------------------------------------------------------------------------
        ' Purpose:  Returns the all fields for a row of data.
        ' Returned: clsDrSaleDemographic.
        '-------------------------------------------------------------------------------

        Using clsTrace As New modPerformance.TraceObject()
            ' Combines the equality filter of GetRecord's parameter overload with the first-row
            ' rule of the parameterless GetDataRow. If three rows share the given "@SaleID", only
            ' the first one returned is kept and the other two are discarded.
            Dim drReturn As clsDrSaleDemographic = Nothing

            Try
                Dim asbFilter As New List(Of String)

                Dim strSQL As String = _
                     "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] " & _
                     "FROM [SaleDemographic]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    asbFilter.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If asbFilter.Count > 0 Then
                    strSQL += " WHERE " & String.Join(" AND ", asbFilter.ToArray)
                End If

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaSqlAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Using dtTable As New clsDtSaleDemographic()
                            sdaSqlAdapter.Fill(dtTable)

                            ' A Rows.Count of 0 leaves drReturn as Nothing, so callers must test
                            ' for Nothing before they use the row.
                            If dtTable.Rows.Count > 0 Then
                                drReturn = DirectCast(dtTable.Rows(0), clsDrSaleDemographic)
                            End If
                        End Using
                    End Using
                End Using
            Catch thePossibleException As Threading.ThreadAbortException
                clsTrace.Exception(thePossibleException)
                Throw
            Catch excError As Exception
                clsTrace.Exception(excError)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataRow: Error retrieving data from table ""SaleDemographic"": " & excError.Message, excError)
            End Try

            GetDataRow = drReturn
        End Using
    End Function

    '-------------------------------------------------------------------------------
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrSaleDemographic
        '-------------------------------------------------------------------------------
        ' Purpose:  Returns the all fields for a row of data.
        ' Returned: clsDrSaleDemographic.
        '-------------------------------------------------------------------------------

        Using clsTrace As New modPerformance.TraceObject()
            ' Same as the parameter overload of GetDataRow, but String values use LIKE. A pattern
            ' of "%" on a string column matches every row with a non-null value there, and the
            ' first of those rows is returned.
            Dim drReturn As clsDrSaleDemographic = Nothing

            Try
                Dim asbFilter As New List(Of String)

                Dim strSQL As String = _
                     "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] " & _
                     "FROM [SaleDemographic]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If (TypeOf spParam.Value Is String) Then
                        asbFilter.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        asbFilter.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If asbFilter.Count > 0 Then
                    strSQL += " WHERE " & String.Join(" AND ", asbFilter.ToArray)
                End If

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaSqlAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Using dtTable As New clsDtSaleDemographic()
                            sdaSqlAdapter.Fill(dtTable)

                            If dtTable.Rows.Count > 0 Then
                                drReturn = DirectCast(dtTable.Rows(0), clsDrSaleDemographic)
                            End If
                        End Using
                    End Using
                End Using
            Catch thePossibleException As Threading.ThreadAbortException
                clsTrace.Exception(thePossibleException)
                Throw
            Catch excError As Exception
                clsTrace.Exception(excError)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataRow: Error retrieving data from table ""SaleDemographic"": " & excError.Message, excError)
            End Try

            GetDataRowLike = drReturn
        End Using
    End Function


    '-------------------------------------------------------------------------------
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal intSaleDemographicID As Integer) As clsDrSaleDemographic
        '-------------------------------------------------------------------------------
        ' Purpose:  Returns the all fields for a row of data.
        '  Inputs:  intSaleDemographicID.
        ' Outputs:  clsDrSaleDemographic.
        '-------------------------------------------------------------------------------

        Using clsTrace As New modPerformance.TraceObject()
            ' The function value starts as Nothing, so a caller gets Nothing when no row has the
            ' ID. This overload assigns to the function name directly instead of using a local
            ' variable.
            GetDataRow = Nothing

            Try
                Dim strSQL As String = _
                     "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] " & _
                     "FROM [SaleDemographic] " & _
                     "WHERE [SaleDemographicID] = @SaleDemographicID"

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The ID is bound as a parameter here, unlike the column names in the filter
                    ' overloads, which are spliced into the SQL text.
                    scCommand.Parameters.AddWithValue("@SaleDemographicID", intSaleDemographicID)

                    Using sdaSqlAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Using dtTable As New clsDtSaleDemographic()
                            sdaSqlAdapter.Fill(dtTable)

                            If dtTable.Rows.Count > 0 Then
                                ' Only the first filled row is returned, even if the query matched
                                ' more than one row.
                                GetDataRow = DirectCast(dtTable.Rows(0), clsDrSaleDemographic)
                            End If
                        End Using
                    End Using
                End Using
            Catch thePossibleException As Threading.ThreadAbortException
                clsTrace.Exception(thePossibleException)
                Throw
            Catch excError As Exception
                clsTrace.Exception(excError)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataRow: Error retrieving data from table ""SaleDemographic"": " & excError.Message, excError)
            End Try
        End Using
    End Function

    '-------------------------------------------------------------------------------
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection) As clsDtSaleDemographic
        '-------------------------------------------------------------------------------
        ' Purpose:  Returns all fields for all rows in a table.
        '  Inputs:  none.
        ' Outputs:  clsDtSaleDemographic.
        '-------------------------------------------------------------------------------

        Using clsTrace As New modPerformance.TraceObject()

            ' Returns every row of SaleDemographic in a new clsDtSaleDemographic over the caller's
            ' connection. An empty table gives a table with zero rows, never Nothing.
            Try
                Dim strSQL As String = _
                     "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] " & _
                     "FROM [SaleDemographic]"

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    Using sdaSqlAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' The table is created before Fill, and Fill without a table name adds the
                        ' rows straight into it.
                        GetDataTable = New clsDtSaleDemographic()
                        sdaSqlAdapter.Fill(GetDataTable)
                    End Using
                End Using
            Catch thePossibleException As Threading.ThreadAbortException
                clsTrace.Exception(thePossibleException)
                Throw
            Catch excError As Exception
                clsTrace.Exception(excError)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataTable: Error retrieving data from table ""SaleDemographic"": " & excError.Message, excError)
            End Try
        End Using
    End Function

    '-------------------------------------------------------------------------------
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection) As clsDtSaleDemographic
        '-------------------------------------------------------------------------------
        ' Purpose:  Returns all fields for all rows in a table.
        '  Inputs:  strOrderBy - fieldname or list of fieldnames.
        '           e.g. GetDataTableSort("LastName,FirstName",loDatabaseConnection)
        ' Outputs:  clsDtSaleDemographic.
        '-------------------------------------------------------------------------------

        Using clsTrace As New modPerformance.TraceObject()

            ' Same as GetDataTable with an ORDER BY added. The sort text is checked inside the
            ' Try, so a rejected value such as "Age;x" ends up as an ApplicationException that
            ' wraps the one thrown by SafeOrderBy.
            Try
                ' " ORDER BY " carries its own leading space because the FROM text ends without
                ' one.
                Dim strSQL As String = _
                     "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] " & _
                     "FROM [SaleDemographic]" & _
                     " ORDER BY " & SafeOrderBy(strOrderBy)

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    Using sdaSqlAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        GetDataTableSort = New clsDtSaleDemographic()
                        sdaSqlAdapter.Fill(GetDataTableSort)
                    End Using
                End Using
            Catch thePossibleException As Threading.ThreadAbortException
                clsTrace.Exception(thePossibleException)
                Throw
            Catch excError As Exception
                clsTrace.Exception(excError)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataTable: Error retrieving data from table ""SaleDemographic"": " & excError.Message, excError)
            End Try
        End Using
    End Function

    '-------------------------------------------------------------------------------
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtSaleDemographic
        '-------------------------------------------------------------------------------
        ' Purpose:  Returns all fields for all rows in a table based on the passed SqlParameterlist.
        ' Returned: clsDtSaleDemographic.
        '-------------------------------------------------------------------------------

        Using clsTrace As New modPerformance.TraceObject()

            ' Filtered form of GetDataTable, returning every row that satisfies all the parameter
            ' equalities. Passing no parameters gives the same rows as GetDataTable(scConnection).
            Try
                Dim asbFilter As New List(Of String)

                Dim strSQL As String = _
                     "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] " & _
                     "FROM [SaleDemographic]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    asbFilter.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If asbFilter.Count > 0 Then
                    strSQL += " WHERE " & String.Join(" AND ", asbFilter.ToArray)
                End If

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The SQL text names each parameter, so each placeholder must have a matching
                    ' entry in this collection for the server to bind it. The names were already
                    ' checked when the text was built.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaSqlAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        GetDataTable = New clsDtSaleDemographic()
                        sdaSqlAdapter.Fill(GetDataTable)
                    End Using
                End Using
            Catch thePossibleException As Threading.ThreadAbortException
                clsTrace.Exception(thePossibleException)
                Throw
            Catch excError As Exception
                clsTrace.Exception(excError)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataTable: Error retrieving data from table ""SaleDemographic"": " & excError.Message, excError)
            End Try
        End Using
    End Function

    '-------------------------------------------------------------------------------
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtSaleDemographic
        '-------------------------------------------------------------------------------
        ' Purpose:  Returns all fields for all rows in a table based on the passed SqlParameterlist.
        ' Returned: clsDtSaleDemographic.
        '-------------------------------------------------------------------------------

        Using clsTrace As New modPerformance.TraceObject()

            ' Applies the same equality filter as the parameter overload of GetDataTable, then
            ' sorts the result by strOrderBy.
            Try
                Dim asbFilter As New List(Of String)

                Dim strSQL As String = _
                     "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] " & _
                     "FROM [SaleDemographic]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    asbFilter.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If asbFilter.Count > 0 Then
                    strSQL += " WHERE " & String.Join(" AND ", asbFilter.ToArray)
                End If
                ' ORDER BY must follow the WHERE clause, so it is appended after the filter:
                ' "@SaleID" with "Age DESC" gives "... WHERE [SaleID] = @SaleID ORDER BY Age
                ' DESC". SafeOrderBy runs after the parameter loop, so a missing '@' is reported
                ' before a bad sort text.
                strSQL += " ORDER BY " & SafeOrderBy(strOrderBy)

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaSqlAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        GetDataTableSort = New clsDtSaleDemographic()
                        sdaSqlAdapter.Fill(GetDataTableSort)
                    End Using
                End Using
            Catch thePossibleException As Threading.ThreadAbortException
                clsTrace.Exception(thePossibleException)
                Throw
            Catch excError As Exception
                clsTrace.Exception(excError)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataTable: Error retrieving data from table ""SaleDemographic"": " & excError.Message, excError)
            End Try
        End Using
    End Function

    '-------------------------------------------------------------------------------
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtSaleDemographic
        '-------------------------------------------------------------------------------
        ' Purpose:  Returns all fields for all rows in a table based on the passed SqlParameterlist.
        ' Returned: clsDtSaleDemographic.
        '-------------------------------------------------------------------------------

        Using clsTrace As New modPerformance.TraceObject()

            ' Returns all rows that match the filter, using LIKE for String values and equality
            ' for everything else. For example, "@Gender" = "M" and "@Age" = 30 give " WHERE
            ' [Gender] LIKE @Gender AND [Age] = @Age".
            Try
                Dim asbFilter As New List(Of String)

                Dim strSQL As String = _
                     "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] " & _
                     "FROM [SaleDemographic]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If (TypeOf spParam.Value Is String) Then
                        asbFilter.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        asbFilter.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If asbFilter.Count > 0 Then
                    strSQL += " WHERE " & String.Join(" AND ", asbFilter.ToArray)
                End If

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaSqlAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        GetDataTableLike = New clsDtSaleDemographic()
                        sdaSqlAdapter.Fill(GetDataTableLike)
                    End Using
                End Using
            Catch thePossibleException As Threading.ThreadAbortException
                clsTrace.Exception(thePossibleException)
                Throw
            Catch excError As Exception
                clsTrace.Exception(excError)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataTable: Error retrieving data from table ""SaleDemographic"": " & excError.Message, excError)
            End Try
        End Using
    End Function

    '-------------------------------------------------------------------------------
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtSaleDemographic
        '-------------------------------------------------------------------------------
        ' Purpose:  Returns all fields for all rows in a table based on the passed SqlParameterlist.
        ' Returned: clsDtSaleDemographic.
        '-------------------------------------------------------------------------------

        Using clsTrace As New modPerformance.TraceObject()

            ' Combines the filter of GetDataTableLike with the sort of GetDataTableSort over the
            ' caller's connection.
            Try
                Dim asbFilter As New List(Of String)

                Dim strSQL As String = _
                     "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] " & _
                     "FROM [SaleDemographic]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If (TypeOf spParam.Value Is String) Then
                        asbFilter.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        asbFilter.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If asbFilter.Count > 0 Then
                    strSQL += " WHERE " & String.Join(" AND ", asbFilter.ToArray)
                End If
                ' Appended last for the same reason as in GetDataTableSort. An empty or blank
                ' strOrderBy fails the pattern, which needs at least one word, so this method
                ' always requires a sort text.
                strSQL += " ORDER BY " & SafeOrderBy(strOrderBy)

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaSqlAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        GetDataTableLikeSort = New clsDtSaleDemographic()
                        sdaSqlAdapter.Fill(GetDataTableLikeSort)
                    End Using
                End Using
            Catch thePossibleException As Threading.ThreadAbortException
                clsTrace.Exception(thePossibleException)
                Throw
            Catch excError As Exception
                clsTrace.Exception(excError)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataTable: Error retrieving data from table ""SaleDemographic"": " & excError.Message, excError)
            End Try
        End Using
    End Function

    '-------------------------------------------------------------------------------
    Private Shared Function SafeOrderBy(ByVal strOrderBy As String) As String
        '-------------------------------------------------------------------------------
        ' Purpose:  Accepts only a list of column names, each optionally ASC or DESC.
        '-------------------------------------------------------------------------------
        If strOrderBy Is Nothing OrElse Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*\[?\w+\]?(\s+(ASC|DESC))?(\s*,\s*\[?\w+\]?(\s+(ASC|DESC))?)*\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then
            ' Nothing and any text that does not match the pattern are rejected. The pattern
            ' accepts comma-separated items, each a run of letters, digits or underscores with
            ' optional square brackets and an optional ASC or DESC in any letter case, with
            ' whitespace around the items. So "[Age] desc, Gender" passes, while "Age; x", "Age-1"
            ' and an empty string fail.
            Throw New ApplicationException("Invalid sort order: " & strOrderBy)
        End If
        ' The accepted text is returned unchanged, including its whitespace and brackets, and the
        ' callers concatenate it straight into their SQL.
        Return strOrderBy
    End Function

End Class

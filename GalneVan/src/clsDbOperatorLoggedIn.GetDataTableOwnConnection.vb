' Reads the OperatorLoggedIn table's three columns into a single typed row, a typed table or a
' typed data set, and each call opens and closes its own connection. Each method that takes
' SqlParameters turns each parameter's name, minus its '@', into the column it filters. It joins
' those tests with AND and attaches the same parameter objects to the command, so values never
' enter the SQL text. The Like variants test string-valued parameters with LIKE instead of =, and
' the Sort variants pass the caller's text through ValidateOrderBy before appending it as the
' ORDER BY clause. Every failure except a thread abort is handed to ToTrace.Exception and rethrown
' wrapped in an ApplicationException that keeps the original as its inner exception.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbOperatorLoggedIn

    #Region "GetDataRow"

    ''' <summary>
    ''' Get row details for the specified row
    ''' </summary>
    ''' <param name="aspParams">The field/value pairs for the WHERE statement</param>
    Friend Shared Function GetDataRow( _
            ByVal ParamArray aspParams As SqlParameter() _
            ) As clsDrOperatorLoggedIn

        ' ToTrace wraps the whole body, so it is disposed both after the return value is computed
        ' and when an exception leaves the method.
        Using ToTrace As New TraceObject

            ' Stays Nothing when no row matches the filter, which is how the caller learns that
            ' nothing was found.
            Dim rtnValue As clsDrOperatorLoggedIn = Nothing

            Try

                Dim strSql As String
                Dim aiParam As SqlParameter
                ' Collects one "column = parameter" test per parameter, to be joined with AND
                ' below.
                Dim astrParams As New List(Of String)

                strSql = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn]"

                ' An empty ParamArray skips this loop and leaves astrParams empty, so the whole
                ' table is selected and its first row is returned.
                For Each aiParam In aspParams

                    ' make sure param name starts with '@'
                    If Not aiParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aiParam.ParameterName)

                    ' The column name is the parameter name with '@' trimmed from both ends, so
                    ' @Register gives "[Register] = @Register". Only the name goes into the SQL
                    ' text. A name that is not a column of the table makes the query fail on the
                    ' server, and that error surfaces through the general catch below.
                    astrParams.Add("[" & aiParam.ParameterName.Trim("@"c) & "] = " & aiParam.ParameterName)

                Next

                ' With @OperatorCode and @Register the statement becomes "... FROM
                ' [OperatorLoggedIn] WHERE [OperatorCode] = @OperatorCode AND [Register] =
                ' @Register".
                If astrParams.Count > 0 Then _
                    strSql &= " WHERE " & String.Join(" AND ", astrParams.ToArray)

                Using clSqlConnection As _
                        New SqlConnection(g_strConnectionString)

                    ' The connection is opened before Fill, and the adapter leaves an already open
                    ' connection open, so the Close below and the Using block own its shutdown.
                    clSqlConnection.Open()

                    Using cmSqlCommand As _
                            New SqlCommand(strSql, clSqlConnection)
                        ' Sixty seconds, twice the SqlCommand default of thirty.
                        cmSqlCommand.CommandTimeout = 60
                        ' The caller's own SqlParameter objects are attached, so the names checked
                        ' in the loop are exactly the ones the SQL text refers to.
                        cmSqlCommand.Parameters.AddRange(aspParams)

                        Using daSqlDataAdapter As _
                                New SqlDataAdapter(cmSqlCommand)

                            ' The typed table lives only inside this block, and only its first row
                            ' is handed out of it.
                            Using dtContent As _
                                    New clsDtOperatorLoggedIn

                                daSqlDataAdapter.Fill(dtContent)

                                ' With no ORDER BY, the server decides which row comes first when
                                ' several match, and the others are dropped.
                                If dtContent.Rows.Count > 0 Then _
                                    rtnValue = dtContent.Rows(0)

                            End Using

                        End Using

                    End Using

                    ' Reached only on success; when an exception occurs, the Using block still
                    ' closes the connection.
                    clSqlConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException

                ' Thread aborts are caught ahead of the general handler so that they are traced
                ' but rethrown unchanged rather than wrapped. This catch must stay before the
                ' Exception catch, or it would never run.
                ToTrace.Exception(ex)
                Throw

            Catch ex As Exception

                ToTrace.Exception(ex)
                ' Every other failure is wrapped once more with the table name and keeps the
                ' original as InnerException, including the ApplicationException for a missing '@'
                ' that is raised inside this Try.
                Throw New ApplicationException( _
                    "clsDbOperatorLoggedIn.GetDataRow: Error retrieving data from table ""OperatorLoggedIn"": " & _
                    ex.Message, ex)

            End Try

            'Return the DataRow
            Return rtnValue

        End Using

    End Function

    ''' <summary>
    ''' Get row details for the specified row
    ''' </summary>
    ''' <param name="aspParams">The field/value pairs for the WHERE statement</param>
    Friend Shared Function GetDataRowLike( _
            ByVal ParamArray aspParams As SqlParameter() _
            ) As clsDrOperatorLoggedIn

        ' Follows the same flow as GetDataRow and returns the first match or Nothing; only the
        ' test built for each parameter differs.
        Using ToTrace As New TraceObject

            Dim rtnValue As clsDrOperatorLoggedIn = Nothing

            Try

                Dim strSql As String
                Dim aiParam As SqlParameter
                Dim astrParams As New List(Of String)

                strSql = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn]"

                For Each aiParam In aspParams

                    ' make sure param name starts with '@'
                    If Not aiParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aiParam.ParameterName)

                    ' A String value selects LIKE, so the caller puts any % or _ wildcards in the
                    ' value itself. For example, 'AB%' on @OperatorCode gives "[OperatorCode] LIKE
                    ' @OperatorCode" and matches codes starting with AB. Any other value type,
                    ' including Nothing or DBNull, falls back to =.
                    If TypeOf aiParam.Value Is String Then
                        astrParams.Add("[" & aiParam.ParameterName.Trim("@"c) & "] LIKE " & aiParam.ParameterName)
                    Else
                        astrParams.Add("[" & aiParam.ParameterName.Trim("@"c) & "] = " & aiParam.ParameterName)
                    End If

                Next

                If astrParams.Count > 0 Then _
                    strSql &= " WHERE " & String.Join(" AND ", astrParams.ToArray)

                Using clSqlConnection As _
                        New SqlConnection(g_strConnectionString)

                    clSqlConnection.Open()

                    Using cmSqlCommand As _
                            New SqlCommand(strSql, clSqlConnection)
                        cmSqlCommand.CommandTimeout = 60
                        cmSqlCommand.Parameters.AddRange(aspParams)

                        Using daSqlDataAdapter As _
                                New SqlDataAdapter(cmSqlCommand)

                            Using dtContent As _
                                    New clsDtOperatorLoggedIn

                                daSqlDataAdapter.Fill(dtContent)

                                ' Patterns can match several rows, but only the first one the
                                ' server returns is kept.
                                If dtContent.Rows.Count > 0 Then _
                                    rtnValue = dtContent.Rows(0)

                            End Using

                        End Using

                    End Using

                    clSqlConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException

                ToTrace.Exception(ex)
                Throw

            Catch ex As Exception

                ToTrace.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbOperatorLoggedIn.GetDataRow: Error retrieving data from table ""OperatorLoggedIn"": " & _
                    ex.Message, ex)

            End Try

            'Return the DataRow
            Return rtnValue

        End Using

    End Function

    #End Region

    #Region "GetDataTable"

    ''' <summary>
    ''' Get details for all elements
    ''' </summary>
    Friend Shared Function GetDataTable() _
            As clsDtOperatorLoggedIn

        ' Takes no filter and no parameters, so the fixed statement returns every row of the
        ' table.
        Using ToTrace As New TraceObject

            ' Left unassigned at declaration; any path that reaches the Return has passed Fill,
            ' because both catch blocks throw.
            Dim rtnValue As clsDtOperatorLoggedIn

            Try

                Dim strSql As String

                strSql = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn]"

                Using clSqlConnection As _
                        New SqlConnection(g_strConnectionString)

                    clSqlConnection.Open()

                    Using cmSqlCommand As _
                            New SqlCommand(strSql, clSqlConnection)
                        cmSqlCommand.CommandTimeout = 60

                        Using daSqlDataAdapter As _
                                New SqlDataAdapter(cmSqlCommand)

                            ' Created fresh for each call. Fill adds the rows to it, and when the
                            ' table holds no rows, an empty table comes back rather than Nothing.
                            rtnValue = New clsDtOperatorLoggedIn

                            daSqlDataAdapter.Fill(rtnValue)

                        End Using

                    End Using

                    clSqlConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException

                ToTrace.Exception(ex)
                Throw

            Catch ex As Exception

                ToTrace.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbOperatorLoggedIn.GetDataTable: Error retrieving data from table ""OperatorLoggedIn"": " & _
                    ex.Message, ex)

            End Try

            'Return the DataTable
            Return rtnValue

        End Using

    End Function

    ''' <summary>
    ''' Get sorted details for all elements
    ''' </summary>
    ''' <param name="strOrderBy">The ORDER BY fields</param>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) _
            As clsDtOperatorLoggedIn

        Using ToTrace As New TraceObject

            Dim rtnValue As clsDtOperatorLoggedIn

            Try

                Dim strSql As String

                ' Validation runs before the text is concatenated. An ArgumentException from it is
                ' caught below and reaches the caller wrapped in an ApplicationException.
                ValidateOrderBy(strOrderBy)

                ' When strOrderBy is Nothing, (SELECT NULL) gives ORDER BY an expression that
                ' imposes no particular order. An empty string never reaches this line, because
                ' ValidateOrderBy rejects it.
                strSql = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using clSqlConnection As _
                        New SqlConnection(g_strConnectionString)

                    clSqlConnection.Open()

                    Using cmSqlCommand As _
                            New SqlCommand(strSql, clSqlConnection)
                        cmSqlCommand.CommandTimeout = 60

                        Using daSqlDataAdapter As _
                                New SqlDataAdapter(cmSqlCommand)

                            rtnValue = New clsDtOperatorLoggedIn

                            daSqlDataAdapter.Fill(rtnValue)

                        End Using

                    End Using

                    clSqlConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException

                ToTrace.Exception(ex)
                Throw

            Catch ex As Exception

                ToTrace.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbOperatorLoggedIn.GetDataTable: Error retrieving data from table ""OperatorLoggedIn"": " & _
                    ex.Message, ex)

            End Try

            'Return the DataTable
            Return rtnValue

        End Using

    End Function

    ''' <summary>
    ''' Get details for specified rows
    ''' </summary>
    ''' <param name="aspParams">The field/value pairs for the WHERE statement</param>
    Friend Shared Function GetDataTable( _
            ByVal ParamArray aspParams As SqlParameter() _
            ) As clsDtOperatorLoggedIn

        ' An explicitly empty array reaches this overload and returns every row, the same result
        ' as the parameterless overload.
        Using ToTrace As New TraceObject

            Dim rtnValue As clsDtOperatorLoggedIn

            Try

                Dim strSql As String
                Dim aiParam As SqlParameter
                Dim astrParams As New List(Of String)

                strSql = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn]"

                For Each aiParam In aspParams

                    ' make sure param name starts with '@'
                    If Not aiParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aiParam.ParameterName)

                    ' Every filter here is an equality test, even for strings; GetDataTableLike is
                    ' the variant that matches patterns.
                    astrParams.Add("[" & aiParam.ParameterName.Trim("@"c) & "] = " & aiParam.ParameterName)

                Next

                If astrParams.Count > 0 Then _
                    strSql &= " WHERE " & String.Join(" AND ", astrParams.ToArray)

                Using clSqlConnection As _
                        New SqlConnection(g_strConnectionString)

                    clSqlConnection.Open()

                    Using cmSqlCommand As _
                            New SqlCommand(strSql, clSqlConnection)
                        cmSqlCommand.CommandTimeout = 60
                        cmSqlCommand.Parameters.AddRange(aspParams)

                        Using daSqlDataAdapter As _
                                New SqlDataAdapter(cmSqlCommand)

                            ' All matching rows are kept, unlike GetDataRow, which keeps only the
                            ' first.
                            rtnValue = New clsDtOperatorLoggedIn

                            daSqlDataAdapter.Fill(rtnValue)

                        End Using

                    End Using

                    clSqlConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException

                ToTrace.Exception(ex)
                Throw

            Catch ex As Exception

                ToTrace.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbOperatorLoggedIn.GetDataTable: Error retrieving data from table ""OperatorLoggedIn"": " & _
                    ex.Message, ex)

            End Try

            'Return the DataTable
            Return rtnValue

        End Using

    End Function

    ''' <summary>
    ''' Get sorted details for specified rows
    ''' </summary>
    ''' <param name="strOrderBy">The ORDER BY fields</param>
    ''' <param name="aspParams">The field/value pairs for the WHERE statement</param>
    Friend Shared Function GetDataTableSort( _
            ByVal strOrderBy As String, _
            ByVal ParamArray aspParams As SqlParameter() _
            ) As clsDtOperatorLoggedIn

        Using ToTrace As New TraceObject

            Dim rtnValue As clsDtOperatorLoggedIn

            Try

                Dim strSql As String
                Dim aiParam As SqlParameter
                Dim astrParams As New List(Of String)

                strSql = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn]"

                For Each aiParam In aspParams

                    ' make sure param name starts with '@'
                    If Not aiParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aiParam.ParameterName)

                    astrParams.Add("[" & aiParam.ParameterName.Trim("@"c) & "] = " & aiParam.ParameterName)

                Next

                If astrParams.Count > 0 Then _
                    strSql &= " WHERE " & String.Join(" AND ", astrParams.ToArray)

                ' The sort text is checked only after the parameter loop, so a missing '@' is
                ' reported before a bad ORDER BY.
                ValidateOrderBy(strOrderBy)

                ' ORDER BY must follow WHERE. For example, "LastSeenUTC DESC" with @Register gives
                ' "... WHERE [Register] = @Register ORDER BY LastSeenUTC DESC".
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using clSqlConnection As _
                        New SqlConnection(g_strConnectionString)

                    clSqlConnection.Open()

                    Using cmSqlCommand As _
                            New SqlCommand(strSql, clSqlConnection)
                        cmSqlCommand.CommandTimeout = 60
                        ' The ORDER BY text carries no parameters of its own; only the WHERE
                        ' filters are bound here.
                        cmSqlCommand.Parameters.AddRange(aspParams)

                        Using daSqlDataAdapter As _
                                New SqlDataAdapter(cmSqlCommand)

                            rtnValue = New clsDtOperatorLoggedIn

                            daSqlDataAdapter.Fill(rtnValue)

                        End Using

                    End Using

                    clSqlConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException

                ToTrace.Exception(ex)
                Throw

            Catch ex As Exception

                ToTrace.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbOperatorLoggedIn.GetDataTable: Error retrieving data from table ""OperatorLoggedIn"": " & _
                    ex.Message, ex)

            End Try

            'Return the DataTable
            Return rtnValue

        End Using

    End Function

    ''' <summary>
    ''' Get details for specified rows
    ''' </summary>
    ''' <param name="aspParams">The field/value pairs for the WHERE statement</param>
    Friend Shared Function GetDataTableLike( _
            ByVal ParamArray aspParams As SqlParameter() _
            ) As clsDtOperatorLoggedIn

        ' Returns every row that matches, using LIKE for string values and = for all others.
        Using ToTrace As New TraceObject

            Dim rtnValue As clsDtOperatorLoggedIn

            Try

                Dim strSql As String
                Dim aiParam As SqlParameter
                Dim astrParams As New List(Of String)

                strSql = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn]"

                For Each aiParam In aspParams

                    ' make sure param name starts with '@'
                    If Not aiParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aiParam.ParameterName)

                    ' Mixed filters are allowed. A string @OperatorCode with a non-string
                    ' @Register reads "[OperatorCode] LIKE @OperatorCode AND [Register] =
                    ' @Register".
                    If TypeOf aiParam.Value Is String Then
                        astrParams.Add("[" & aiParam.ParameterName.Trim("@"c) & "] LIKE " & aiParam.ParameterName)
                    Else
                        astrParams.Add("[" & aiParam.ParameterName.Trim("@"c) & "] = " & aiParam.ParameterName)
                    End If

                Next

                If astrParams.Count > 0 Then _
                    strSql &= " WHERE " & String.Join(" AND ", astrParams.ToArray)

                Using clSqlConnection As _
                        New SqlConnection(g_strConnectionString)

                    clSqlConnection.Open()

                    Using cmSqlCommand As _
                            New SqlCommand(strSql, clSqlConnection)
                        cmSqlCommand.CommandTimeout = 60
                        cmSqlCommand.Parameters.AddRange(aspParams)

                        Using daSqlDataAdapter As _
                                New SqlDataAdapter(cmSqlCommand)

                            rtnValue = New clsDtOperatorLoggedIn

                            ' An empty table means that no row satisfied every test.
                            daSqlDataAdapter.Fill(rtnValue)

                        End Using

                    End Using

                    clSqlConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException

                ToTrace.Exception(ex)
                Throw

            Catch ex As Exception

                ToTrace.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbOperatorLoggedIn.GetDataTable: Error retrieving data from table ""OperatorLoggedIn"": " & _
                    ex.Message, ex)

            End Try

            'Return the DataTable
            Return rtnValue

        End Using

    End Function

    ''' <summary>
    ''' Get details for specified rows
    ''' </summary>
    ''' <param name="strOrderBy">The ORDER BY fields</param>
    ''' <param name="aspParams">The field/value pairs for the WHERE statement</param>
    Friend Shared Function GetDataTableLikeSort( _
            ByVal strOrderBy As String, _
            ByVal ParamArray aspParams As SqlParameter() _
            ) As clsDtOperatorLoggedIn

        Using ToTrace As New TraceObject

            Dim rtnValue As clsDtOperatorLoggedIn

            Try

                Dim strSql As String
                Dim aiParam As SqlParameter
                Dim astrParams As New List(Of String)

                strSql = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn]"

                For Each aiParam In aspParams

                    ' make sure param name starts with '@'
                    If Not aiParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aiParam.ParameterName)

                    ' Combines the LIKE rule of GetDataTableLike with the validated ORDER BY of
                    ' GetDataTableSort, and the two clauses appear in that order in the SQL text.
                    If TypeOf aiParam.Value Is String Then
                        astrParams.Add("[" & aiParam.ParameterName.Trim("@"c) & "] LIKE " & aiParam.ParameterName)
                    Else
                        astrParams.Add("[" & aiParam.ParameterName.Trim("@"c) & "] = " & aiParam.ParameterName)
                    End If

                Next

                If astrParams.Count > 0 Then _
                    strSql &= " WHERE " & String.Join(" AND ", astrParams.ToArray)

                ' Checked after the filters are built, as in GetDataTableSort, so a parameter-name
                ' error takes precedence.
                ValidateOrderBy(strOrderBy)

                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using clSqlConnection As _
                        New SqlConnection(g_strConnectionString)

                    clSqlConnection.Open()

                    Using cmSqlCommand As _
                            New SqlCommand(strSql, clSqlConnection)
                        cmSqlCommand.CommandTimeout = 60
                        cmSqlCommand.Parameters.AddRange(aspParams)

                        Using daSqlDataAdapter As _
                                New SqlDataAdapter(cmSqlCommand)

                            rtnValue = New clsDtOperatorLoggedIn

                            daSqlDataAdapter.Fill(rtnValue)

                        End Using

                    End Using

                    clSqlConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException

                ToTrace.Exception(ex)
                Throw

            Catch ex As Exception

                ToTrace.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbOperatorLoggedIn.GetDataTable: Error retrieving data from table ""OperatorLoggedIn"": " & _
                    ex.Message, ex)

            End Try

            'Return the DataTable
            Return rtnValue

        End Using

    End Function

    #End Region

    #Region "GetDataSet"

    ''' <summary>
    ''' Get details for all elements
    ''' </summary>
    Friend Shared Function GetDataSet() _
            As clsDsOperatorLoggedIn

        ' Returns the same rows as GetDataTable, placed inside a data set rather than a bare
        ' table.
        Using ToTrace As New TraceObject

            Dim rtnValue As clsDsOperatorLoggedIn

            Try

                Dim strSql As String

                strSql = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn]"

                Using clSqlConnection As _
                        New SqlConnection(g_strConnectionString)

                    clSqlConnection.Open()

                    Using cmSqlCommand As _
                            New SqlCommand(strSql, clSqlConnection)
                        cmSqlCommand.CommandTimeout = 60

                        Using daSqlDataAdapter As _
                                New SqlDataAdapter(cmSqlCommand)

                            ' A new data set is created for each call, so rows from earlier calls
                            ' are never mixed in.
                            rtnValue = New clsDsOperatorLoggedIn

                            ' Rows go into the data set's table named OperatorLoggedIn. Fill
                            ' creates that table when the data set has none by that name, so
                            ' callers should look it up by this name.
                            daSqlDataAdapter.Fill(rtnValue, "OperatorLoggedIn")

                        End Using

                    End Using

                    clSqlConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException

                ToTrace.Exception(ex)
                Throw

            Catch ex As Exception

                ToTrace.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbOperatorLoggedIn.GetDataSet: Error retrieving data from table ""OperatorLoggedIn"": " & _
                    ex.Message, ex)

            End Try

            'Return the DataSet
            Return rtnValue

        End Using

    End Function

    ''' <summary>
    ''' Get sorted details for all elements
    ''' </summary>
    ''' <param name="strOrderBy">The ORDER BY fields</param>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) _
            As clsDsOperatorLoggedIn

        Using ToTrace As New TraceObject

            Dim rtnValue As clsDsOperatorLoggedIn

            Try

                Dim strSql As String

                ' Same check and fallback as GetDataTableSort; the sort applies to the rows stored
                ' in the data set table.
                ValidateOrderBy(strOrderBy)

                strSql = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using clSqlConnection As _
                        New SqlConnection(g_strConnectionString)

                    clSqlConnection.Open()

                    Using cmSqlCommand As _
                            New SqlCommand(strSql, clSqlConnection)
                        cmSqlCommand.CommandTimeout = 60

                        Using daSqlDataAdapter As _
                                New SqlDataAdapter(cmSqlCommand)

                            rtnValue = New clsDsOperatorLoggedIn

                            daSqlDataAdapter.Fill(rtnValue, "OperatorLoggedIn")

                        End Using

                    End Using

                    clSqlConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException

                ToTrace.Exception(ex)
                Throw

            Catch ex As Exception

                ToTrace.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbOperatorLoggedIn.GetDataSet: Error retrieving data from table ""OperatorLoggedIn"": " & _
                    ex.Message, ex)

            End Try

            'Return the DataSet
            Return rtnValue

        End Using

    End Function

    ''' <summary>
    ''' Get details for specified rows
    ''' </summary>
    ''' <param name="aspParams">The field/value pairs for the WHERE statement</param>
    Friend Shared Function GetDataSet( _
            ByVal ParamArray aspParams As SqlParameter() _
            ) As clsDsOperatorLoggedIn

        ' Filters with equality tests exactly as GetDataTable does with parameters, then fills the
        ' named table of a new data set.
        Using ToTrace As New TraceObject

            Dim rtnValue As clsDsOperatorLoggedIn

            Try

                Dim strSql As String
                Dim aiParam As SqlParameter
                Dim astrParams As New List(Of String)

                strSql = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn]"

                For Each aiParam In aspParams

                    ' make sure param name starts with '@'
                    If Not aiParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aiParam.ParameterName)

                    astrParams.Add("[" & aiParam.ParameterName.Trim("@"c) & "] = " & aiParam.ParameterName)

                Next

                If astrParams.Count > 0 Then _
                    strSql &= " WHERE " & String.Join(" AND ", astrParams.ToArray)

                Using clSqlConnection As _
                        New SqlConnection(g_strConnectionString)

                    clSqlConnection.Open()

                    Using cmSqlCommand As _
                            New SqlCommand(strSql, clSqlConnection)
                        cmSqlCommand.CommandTimeout = 60
                        cmSqlCommand.Parameters.AddRange(aspParams)

                        Using daSqlDataAdapter As _
                                New SqlDataAdapter(cmSqlCommand)

                            rtnValue = New clsDsOperatorLoggedIn

                            ' Rows land in the OperatorLoggedIn table of the data set, matching
                            ' the name used by the other data set methods.
                            daSqlDataAdapter.Fill(rtnValue, "OperatorLoggedIn")

                        End Using

                    End Using

                    clSqlConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException

                ToTrace.Exception(ex)
                Throw

            Catch ex As Exception

                ToTrace.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbOperatorLoggedIn.GetDataSet: Error retrieving data from table ""OperatorLoggedIn"": " & _
                    ex.Message, ex)

            End Try

            'Return the DataSet
            Return rtnValue

        End Using

    End Function

    ''' <summary>
    ''' Get sorted details for specified rows
    ''' </summary>
    ''' <param name="strOrderBy">The ORDER BY fields</param>
    ''' <param name="aspParams">The field/value pairs for the WHERE statement</param>
    Friend Shared Function GetDataSetSort( _
            ByVal strOrderBy As String, _
            ByVal ParamArray aspParams As SqlParameter() _
            ) As clsDsOperatorLoggedIn

        ' Builds WHERE, validates and appends ORDER BY in the same order as GetDataTableSort, then
        ' fills a data set.
        Using ToTrace As New TraceObject

            Dim rtnValue As clsDsOperatorLoggedIn

            Try

                Dim strSql As String
                Dim aiParam As SqlParameter
                Dim astrParams As New List(Of String)

                strSql = "SELECT [OperatorCode], [Register], [LastSeenUTC] FROM [OperatorLoggedIn]"

                For Each aiParam In aspParams

                    ' make sure param name starts with '@'
                    If Not aiParam.ParameterName.StartsWith("@") Then _
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aiParam.ParameterName)

                    astrParams.Add("[" & aiParam.ParameterName.Trim("@"c) & "] = " & aiParam.ParameterName)

                Next

                If astrParams.Count > 0 Then _
                    strSql &= " WHERE " & String.Join(" AND ", astrParams.ToArray)

                ' An ArgumentException from here is wrapped by the general catch, so callers see
                ' an ApplicationException whose inner exception carries the rejected text.
                ValidateOrderBy(strOrderBy)

                ' When strOrderBy is Nothing, the statement ends in "ORDER BY (SELECT NULL)",
                ' which keeps the syntax valid without choosing an order.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using clSqlConnection As _
                        New SqlConnection(g_strConnectionString)

                    clSqlConnection.Open()

                    Using cmSqlCommand As _
                            New SqlCommand(strSql, clSqlConnection)
                        cmSqlCommand.CommandTimeout = 60
                        cmSqlCommand.Parameters.AddRange(aspParams)

                        Using daSqlDataAdapter As _
                                New SqlDataAdapter(cmSqlCommand)

                            rtnValue = New clsDsOperatorLoggedIn

                            daSqlDataAdapter.Fill(rtnValue, "OperatorLoggedIn")

                        End Using

                    End Using

                    clSqlConnection.Close()

                End Using

            Catch ex As System.Threading.ThreadAbortException

                ToTrace.Exception(ex)
                Throw

            Catch ex As Exception

                ToTrace.Exception(ex)
                Throw New ApplicationException( _
                    "clsDbOperatorLoggedIn.GetDataSet: Error retrieving data from table ""OperatorLoggedIn"": " & _
                    ex.Message, ex)

            End Try

            'Return the DataSet
            Return rtnValue

        End Using

    End Function

    #End Region

    ''' <summary>
    ''' Reject ORDER BY text that could end or comment out the statement
    ''' </summary>
    ''' <param name="strOrderBy">The ORDER BY fields</param>
    Private Shared Sub ValidateOrderBy(ByVal strOrderBy As String)

        ' Nothing is the only value let through unchecked. An empty or blank string passes the
        ' character checks below but fails the pattern, which needs at least one column name, so
        ' it throws instead of reaching the (SELECT NULL) fallback.
        If strOrderBy Is Nothing Then Return

        ' Statement separators, quotes and comment openers are refused before the pattern test,
        ' and the message repeats the rejected text. "Register DESC,
        ' [OperatorLoggedIn].[LastSeenUTC]" passes both checks, while "Register;" stops here.
        If strOrderBy.Contains(";") OrElse strOrderBy.Contains("'") OrElse _
                strOrderBy.Contains("--") OrElse strOrderBy.Contains("/*") Then _
            Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)

        ' Only a comma-separated list of this table's columns, each optionally followed by ASC or
        ' DESC, is accepted.
        If Not Regex.IsMatch(strOrderBy, _
                "^\s*(\[?OperatorLoggedIn\]?\.)?\[?(OperatorCode|Register|LastSeenUTC)\]?(\s+(ASC|DESC))?" & _
                "(\s*,\s*(\[?OperatorLoggedIn\]?\.)?\[?(OperatorCode|Register|LastSeenUTC)\]?(\s+(ASC|DESC))?)*\s*$", _
                RegexOptions.IgnoreCase) Then _
            Throw New ArgumentException("Invalid ORDER BY clause: " & strOrderBy)

    End Sub

End Class

' Reads rows of the PosLoyaltyCardLogs table through SqlClient, either into a new
' clsDtPosLoyaltyCardLogs table or into the 'PosLoyaltyCardLogs' table of a new
' clsDsPosLoyaltyCardLogs data set, always on the caller's connection and optional transaction.
' Every method selects the same eight columns. The methods differ in how the WHERE clause is built
' (none, one equality test per parameter, LIKE for string-valued parameters, or a fixed CardLogID
' key) and in whether an ORDER BY is appended. The filter methods derive each column name from the
' SqlParameter's own name, so the parameter list both shapes the SQL text and supplies its values.
' All methods share one error path: a failure is recorded on a TraceObject and rethrown as an
' ApplicationException with the original as InnerException, except ThreadAbortException, which is
' rethrown unchanged. No state is kept between calls; each call builds, runs and disposes its own
' command and adapter.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosLoyaltyCardLogs

    '-----------------------------------------------------------------------------------------------------------------------------------------------------------
    '-----------------------------------------------------------------------------------------------------------------------------------------------------------
    'Table Specific SELECT Methods

    '-----------------------------------------------------------------------------------------------------------------------------------------------------------
    Friend Shared Function GetDataTable( _
                ByVal scConnection As SqlConnection, _
                ByVal stTransaction As SqlTransaction, _
                ParamArray ByVal aspParams() As SqlParameter) As clsDtPosLoyaltyCardLogs

        '-------------------------------------------------------------------------------------------------------------------------------------------------------
        Using toTrace As New TraceObject()

            ' Equality filter. Each supplied parameter becomes one "column = parameter" test, and
            ' all tests are joined with AND before the rows are filled into a new typed table.
            ' With no parameters the query has no WHERE clause and returns every row in the table.
            Try

                '------------------------------------------------------------------------------------------------------------------
                Dim strSQL As String
                Dim aspThisParam As SqlParameter

                '------------------------------------------------------------------------------------------------------------------
                'Build SQL with parameters based on supplied Values
                Dim astrParams As New List(Of String)()

                ' The column list is fixed whatever filter is applied, so the returned table
                ' always has the same shape. Each method in this class repeats this list, so a
                ' column added in one method has to be added in all of them to keep the results
                ' alike.
                strSQL = "SELECT " & _
                         "[CardLogID], [CardID], [CardLogTimestamp], " & _
                         "[SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], " & _
                         "[CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                         "FROM [PosLoyaltyCardLogs]"

                ' A ParamArray called with no arguments gives an empty array, so the loop simply
                ' doesn't run. Each SqlParameter is used twice: once here to write the SQL text,
                ' and again below as a value in the command's parameter collection.
                For Each aspThisParam In aspParams

                    ' The name check runs before any SQL is sent. Because this exception is raised
                    ' inside the Try, the general Catch wraps it again, so the caller sees the
                    ' table-level error message with this message as the InnerException.
                    If Not aspThisParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspThisParam.ParameterName)
                    End If

                    ' The column name is the parameter name with its '@' trimmed, so every name
                    ' must match a column of PosLoyaltyCardLogs. For example, '@CardID' gives
                    ' '[CardID] = @CardID'. A name that matches no column is only rejected by the
                    ' server when the command runs, and that SqlException is wrapped like any
                    ' other failure.
                    astrParams.Add("[" & aspThisParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspThisParam.ParameterName)

                Next

                ' Example with two parameters, '@CardID' and '@SaleID': the text becomes '... FROM
                ' [PosLoyaltyCardLogs] WHERE [CardID] = @CardID AND [SaleID] = @SaleID'. Under SQL
                ' Server's default ANSI_NULLS setting, an equality test against a DBNull value
                ' matches no row, even rows whose column is NULL.
                If astrParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrParams.ToArray(), " AND ")
                End If

                '------------------------------------------------------------------------------------------------------------------
                'Create command and fill data table
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' CommandTimeout is in seconds. A query that runs longer fails with a
                    ' SqlException, which reaches the caller wrapped in ApplicationException. The
                    ' command carries the caller's transaction because SqlClient refuses to run a
                    ' command on a connection with a pending local transaction unless that
                    ' transaction is set.
                    cmSQL.CommandTimeout = 60
                    ' The same parameter objects that built the text are attached here, so the
                    ' names in the SQL and in the collection always agree. A SqlParameter can
                    ' belong to only one parameter collection at a time.
                    cmSQL.Parameters.AddRange(aspParams)

                    ' Fill opens the connection for the read if it is closed and closes it again
                    ' afterwards; a connection that is already open is left open.
                    Using adData As New SqlDataAdapter(cmSQL)

                        'Fill table and return result
                        Dim dtResults As New clsDtPosLoyaltyCardLogs()
                        ' Fill matches result columns to the typed table's columns by name and
                        ' adds one row per result row. No matches give an empty table, not
                        ' Nothing.
                        adData.Fill(dtResults)
                        ' Returning from inside both Using blocks disposes the adapter and the
                        ' command first. The filled table is disconnected from them, so it stays
                        ' usable.
                        Return dtResults

                    End Using

                End Using
                '------------------------------------------------------------------------------------------------------------------

            Catch ex As System.Threading.ThreadAbortException
                'Record trace
                toTrace.Exception(ex)

                'We do not pass a thread aborted exception as this is a
                'controlled exception that indicates the thread termination flow.
                Throw

            Catch ex As Exception
                'Record trace
                toTrace.Exception(ex)

                'Throw to caller
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataTable: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

            End Try

        End Using
        '-------------------------------------------------------------------------------------------------------------------------------------------------------

    End Function

    ''' <summary>
    ''' This uses the same equality filter as GetDataTable, with strOrderBy appended verbatim after
    ''' ORDER BY. It must be a valid ORDER BY list such as "[CardLogTimestamp] DESC".
    ''' </summary>
    Friend Shared Function GetDataTableSort( _
                ByVal strOrderBy As String, _
                ByVal scConnection As SqlConnection, _
                ByVal stTransaction As SqlTransaction, _
                ParamArray ByVal aspParams() As SqlParameter) As clsDtPosLoyaltyCardLogs

        '-------------------------------------------------------------------------------------------------------------------------------------------------------
        Using toTrace As New TraceObject()

            ' Uses the same filter as GetDataTable, then adds a sort. On failure, the
            ' ThreadAbortException handler must stay ahead of the general Exception handler, which
            ' would otherwise catch that exception and wrap it. The bare Throw keeps the original
            ' exception and its stack trace.
            Try

                '------------------------------------------------------------------------------------------------------------------
                Dim strSQL As String
                Dim aspThisParam As SqlParameter

                '------------------------------------------------------------------------------------------------------------------
                'Build SQL with parameters based on supplied Values
                Dim astrParams As New List(Of String)()

                ' The column list matches GetDataTable, so both methods fill the same table shape.
                strSQL = "SELECT " & _
                         "[CardLogID], [CardID], [CardLogTimestamp], " & _
                         "[SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], " & _
                         "[CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                         "FROM [PosLoyaltyCardLogs]"

                ' The filter is built exactly as in GetDataTable. Parameters are ANDed in the
                ' order given; that order changes only the text, not which rows match.
                For Each aspThisParam In aspParams

                    If Not aspThisParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspThisParam.ParameterName)
                    End If

                    astrParams.Add("[" & aspThisParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspThisParam.ParameterName)

                Next

                ' The WHERE clause has to come before ORDER BY, so the filter is finished before
                ' the sort text is added.
                If astrParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrParams.ToArray(), " AND ")
                End If

                ' A bare 'ORDER BY' would be a syntax error, so Nothing or an empty string falls
                ' back to '(SELECT NULL)'. SQL Server accepts that expression, and it imposes no
                ' order, so rows then come back in whatever order the server returns them.
                ' Example: strOrderBy '[CardLogTimestamp] DESC' with '@CardID' gives '... WHERE
                ' [CardID] = @CardID ORDER BY [CardLogTimestamp] DESC'.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                '------------------------------------------------------------------------------------------------------------------
                'Create command and fill data table
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSQL.CommandTimeout = 60
                    ' Only the filter parameters are attached. The sort text is part of the SQL
                    ' itself, so a sort column needs no parameter.
                    cmSQL.Parameters.AddRange(aspParams)

                    Using adData As New SqlDataAdapter(cmSQL)

                        'Fill table and return result
                        Dim dtResults As New clsDtPosLoyaltyCardLogs()
                        ' Fill adds rows in the order the server sends them, so the table's rows
                        ' follow the ORDER BY.
                        adData.Fill(dtResults)
                        Return dtResults

                    End Using

                End Using
                '------------------------------------------------------------------------------------------------------------------

            Catch ex As System.Threading.ThreadAbortException
                'Record trace
                toTrace.Exception(ex)

                'We do not pass a thread aborted exception as this is a
                'controlled exception that indicates the thread termination flow.
                Throw

            Catch ex As Exception
                'Record trace
                toTrace.Exception(ex)

                'Throw to caller
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataTable: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

            End Try

        End Using
        '-------------------------------------------------------------------------------------------------------------------------------------------------------

    End Function

    ''' <summary>
    ''' Works like GetDataTable, except that string-valued parameters are matched with LIKE, so the
    ''' caller can put SQL wildcards in the value. All other parameters still use equality, and all
    ''' tests are ANDed together.
    ''' </summary>
    Friend Shared Function GetDataTableLike( _
                ByVal scConnection As SqlConnection, _
                ByVal stTransaction As SqlTransaction, _
                ParamArray ByVal aspParams() As SqlParameter) As clsDtPosLoyaltyCardLogs

        '-------------------------------------------------------------------------------------------------------------------------------------------------------
        Using toTrace As New TraceObject()

            Try

                '------------------------------------------------------------------------------------------------------------------
                Dim strSQL As String
                Dim aspThisParam As SqlParameter

                '------------------------------------------------------------------------------------------------------------------
                'Build SQL with parameters based on supplied Values
                Dim astrParams As New List(Of String)()

                strSQL = "SELECT " & _
                         "[CardLogID], [CardID], [CardLogTimestamp], " & _
                         "[SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], " & _
                         "[CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                         "FROM [PosLoyaltyCardLogs]"

                For Each aspThisParam In aspParams

                    If Not aspThisParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspThisParam.ParameterName)
                    End If

                    ' The operator is chosen from the runtime type of Value, not from the
                    ' parameter's DbType. A String gives LIKE; anything else, including Nothing,
                    ' DBNull, a Guid or a number, gives '='. Example: '@CardID' holding a Guid and
                    ' '@SaleID' holding the string 'S10%' give '[CardID] = @CardID AND [SaleID]
                    ' LIKE @SaleID', which matches values beginning with 'S10'.
                    If TypeOf (aspThisParam.Value) Is String Then
                        ' In the value, '%' and '_' act as wildcards. A literal percent sign or
                        ' underscore must be escaped by the caller, for example as '[%]'.
                        astrParams.Add("[" & aspThisParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspThisParam.ParameterName)
                    Else
                        astrParams.Add("[" & aspThisParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspThisParam.ParameterName)
                    End If

                Next

                ' With no parameters no WHERE clause is added, so this returns every row, the same
                ' as GetDataTable.
                If astrParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrParams.ToArray(), " AND ")
                End If

                '------------------------------------------------------------------------------------------------------------------
                'Create command and fill data table
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSQL.CommandTimeout = 60
                    ' Values are sent unchanged; no wildcards are added here. A string without '%'
                    ' or '_' therefore has to match the whole column value.
                    cmSQL.Parameters.AddRange(aspParams)

                    Using adData As New SqlDataAdapter(cmSQL)

                        'Fill table and return result
                        Dim dtResults As New clsDtPosLoyaltyCardLogs()
                        ' The rows go into a new typed table, so an empty match gives an empty
                        ' table rather than Nothing.
                        adData.Fill(dtResults)
                        Return dtResults

                    End Using

                End Using
                '------------------------------------------------------------------------------------------------------------------

            Catch ex As System.Threading.ThreadAbortException
                'Record trace
                toTrace.Exception(ex)

                'We do not pass a thread aborted exception as this is a
                'controlled exception that indicates the thread termination flow.
                Throw

            Catch ex As Exception
                'Record trace
                toTrace.Exception(ex)

                'Throw to caller
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataTable: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

            End Try

        End Using
        '-------------------------------------------------------------------------------------------------------------------------------------------------------

    End Function

    ''' <summary>
    ''' Combines the LIKE filtering of GetDataTableLike with the sort handling of GetDataTableSort.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort( _
                ByVal strOrderBy As String, _
                ByVal scConnection As SqlConnection, _
                ByVal stTransaction As SqlTransaction, _
                ParamArray ByVal aspParams() As SqlParameter) As clsDtPosLoyaltyCardLogs

        '-------------------------------------------------------------------------------------------------------------------------------------------------------
        Using toTrace As New TraceObject()

            Try

                '------------------------------------------------------------------------------------------------------------------
                Dim strSQL As String
                Dim aspThisParam As SqlParameter

                '------------------------------------------------------------------------------------------------------------------
                'Build SQL with parameters based on supplied Values
                Dim astrParams As New List(Of String)()

                strSQL = "SELECT " & _
                         "[CardLogID], [CardID], [CardLogTimestamp], " & _
                         "[SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], " & _
                         "[CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                         "FROM [PosLoyaltyCardLogs]"

                For Each aspThisParam In aspParams

                    If Not aspThisParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspThisParam.ParameterName)
                    End If

                    ' As in GetDataTableLike, only values whose runtime type is String switch to
                    ' LIKE. A number passed for a text column is still compared with '='.
                    If TypeOf (aspThisParam.Value) Is String Then
                        astrParams.Add("[" & aspThisParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspThisParam.ParameterName)
                    Else
                        astrParams.Add("[" & aspThisParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspThisParam.ParameterName)
                    End If

                Next

                If astrParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrParams.ToArray(), " AND ")
                End If

                ' Added after the WHERE clause. Example: no parameters and strOrderBy
                ' '[CardLogPointsEarned] DESC' give '... FROM [PosLoyaltyCardLogs] ORDER BY
                ' [CardLogPointsEarned] DESC', which returns all rows sorted.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                '------------------------------------------------------------------------------------------------------------------
                'Create command and fill data table
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSQL.CommandTimeout = 60
                    ' The parameters are attached only after the text is final, and the sort
                    ' string carries none of them.
                    cmSQL.Parameters.AddRange(aspParams)

                    Using adData As New SqlDataAdapter(cmSQL)

                        'Fill table and return result
                        Dim dtResults As New clsDtPosLoyaltyCardLogs()
                        ' Rows are added in the sorted order the server returns.
                        adData.Fill(dtResults)
                        Return dtResults

                    End Using

                End Using
                '------------------------------------------------------------------------------------------------------------------

            Catch ex As System.Threading.ThreadAbortException
                'Record trace
                toTrace.Exception(ex)

                'We do not pass a thread aborted exception as this is a
                'controlled exception that indicates the thread termination flow.
                Throw

            Catch ex As Exception
                'Record trace
                toTrace.Exception(ex)

                'Throw to caller
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataTable: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

            End Try

        End Using
        '-------------------------------------------------------------------------------------------------------------------------------------------------------

    End Function



    ''' <summary>
    ''' Fetches rows by CardLogID using a fixed WHERE clause and a single parameter. The result is
    ''' still a table, not a single row: it is empty when no log has this ID, so callers check
    ''' Rows.Count. Passing a Guid selects this overload; passing SqlParameter arguments selects the
    ''' ParamArray one.
    ''' </summary>
    Friend Shared Function GetDataTable( _
                ByVal scConnection As SqlConnection, _
                ByVal stTransaction As SqlTransaction, _
                ByVal guidCardLogID As Guid) As clsDtPosLoyaltyCardLogs

        '-------------------------------------------------------------------------------------------------------------------------------------------------------
        Using toTrace As New TraceObject()

            Try

                '------------------------------------------------------------------------------------------------------------------
                Dim strSQL As String

                '------------------------------------------------------------------------------------------------------------------
                'Build SQL
                strSQL = "SELECT " & _
                         "[CardLogID], [CardID], [CardLogTimestamp], " & _
                         "[SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], " & _
                         "[CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                         "FROM [PosLoyaltyCardLogs] WHERE [CardLogID] = @CardLogID"

                '------------------------------------------------------------------------------------------------------------------
                'Create command and fill data table
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSQL.CommandTimeout = 60
                    ' AddWithValue takes the parameter type from the Guid value. The name here
                    ' must match '@CardLogID' in the text above, or the server reports an
                    ' undeclared variable.
                    cmSQL.Parameters.AddWithValue("@CardLogID", guidCardLogID)

                    Using adData As New SqlDataAdapter(cmSQL)

                        'Fill table and return result
                        Dim dtResults As New clsDtPosLoyaltyCardLogs()
                        ' Fill maps the eight selected columns into the typed table by name.
                        adData.Fill(dtResults)
                        Return dtResults

                    End Using

                End Using
                '------------------------------------------------------------------------------------------------------------------

            Catch ex As System.Threading.ThreadAbortException
                'Record trace
                toTrace.Exception(ex)

                'We do not pass a thread aborted exception as this is a
                'controlled exception that indicates the thread termination flow.
                Throw

            Catch ex As Exception
                'Record trace
                toTrace.Exception(ex)

                'Throw to caller
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataTable: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

            End Try
        End Using
        '-------------------------------------------------------------------------------------------------------------------------------------------------------

    End Function

    ''' <summary>
    ''' Looks up rows by CardLogID, with the same ORDER BY fallback as the filter variants.
    ''' </summary>
    Friend Shared Function GetDataTableSort( _
                ByVal strOrderBy As String, _
                ByVal scConnection As SqlConnection, _
                ByVal stTransaction As SqlTransaction, _
                ByVal guidCardLogID As Guid) As clsDtPosLoyaltyCardLogs

        '-------------------------------------------------------------------------------------------------------------------------------------------------------
        Using toTrace As New TraceObject()

            Try

                '------------------------------------------------------------------------------------------------------------------
                Dim strSQL As String

                '------------------------------------------------------------------------------------------------------------------
                'Build SQL
                strSQL = "SELECT " & _
                         "[CardLogID], [CardID], [CardLogTimestamp], " & _
                         "[SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], " & _
                         "[CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                         "FROM [PosLoyaltyCardLogs] WHERE [CardLogID] = @CardLogID " & _
                         "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                '------------------------------------------------------------------------------------------------------------------
                'Create command and fill data table
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSQL.CommandTimeout = 60
                    ' The key is the only parameter; strOrderBy stays plain text in the statement.
                    cmSQL.Parameters.AddWithValue("@CardLogID", guidCardLogID)

                    Using adData As New SqlDataAdapter(cmSQL)

                        'Fill table and return result
                        Dim dtResults As New clsDtPosLoyaltyCardLogs()
                        ' An empty result still returns a new, empty table.
                        adData.Fill(dtResults)
                        Return dtResults

                    End Using

                End Using
                '------------------------------------------------------------------------------------------------------------------

            Catch ex As System.Threading.ThreadAbortException
                'Record trace
                toTrace.Exception(ex)

                'We do not pass a thread aborted exception as this is a
                'controlled exception that indicates the thread termination flow.
                Throw

            Catch ex As Exception
                'Record trace
                toTrace.Exception(ex)

                'Throw to caller
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataTable: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

            End Try
        End Using
        '-------------------------------------------------------------------------------------------------------------------------------------------------------

    End Function


    '-----------------------------------------------------------------------------------------------------------------------------------------------------------
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsPosLoyaltyCardLogs

        '-------------------------------------------------------------------------------------------------------------------------------------------------------
        Using toTrace As New TraceObject()

            ' Returns the whole table, with no filter and no sort, inside a new
            ' clsDsPosLoyaltyCardLogs. No parameters are attached, so the SQL text must contain no
            ' '@' placeholders.
            Try

                '------------------------------------------------------------------------------------------------------------------
                Dim strSQL As String

                strSQL = "SELECT " & _
                         "[CardLogID], [CardID], [CardLogTimestamp], " & _
                         "[SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], " & _
                         "[CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                         "FROM [PosLoyaltyCardLogs]"

                '------------------------------------------------------------------------------------------------------------------
                'Create command and fill data table
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Uses the same 60-second limit as the table methods; an unfiltered read of a
                    ' large table is the most likely to reach it.
                    cmSQL.CommandTimeout = 60

                    Using adData As New SqlDataAdapter(cmSQL)

                        'Fill table and return result
                        Dim dsResults As New clsDsPosLoyaltyCardLogs()
                        ' When given a table name, Fill writes into the data set's table called
                        ' 'PosLoyaltyCardLogs' and creates that table if the data set has none by
                        ' that name. Callers should read the rows through that name.
                        adData.Fill(dsResults, "PosLoyaltyCardLogs")
                        Return dsResults

                    End Using

                End Using
                '------------------------------------------------------------------------------------------------------------------

            Catch ex As System.Threading.ThreadAbortException
                'Record trace
                toTrace.Exception(ex)

                'We do not pass a thread aborted exception as this is a
                'controlled exception that indicates the thread termination flow.
                Throw

            Catch ex As Exception
                'Record trace
                toTrace.Exception(ex)

                'Throw to caller
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataSet: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

            End Try
        End Using
        '-------------------------------------------------------------------------------------------------------------------------------------------------------

    End Function

    ''' <summary>
    ''' Returns the unfiltered data set sorted by strOrderBy. That text is appended verbatim and
    ''' must be a valid ORDER BY list.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsPosLoyaltyCardLogs

        '-------------------------------------------------------------------------------------------------------------------------------------------------------
        Using toTrace As New TraceObject()

            ' Unfiltered like GetDataSet. With no WHERE clause, the sort text follows the FROM
            ' clause directly.
            Try

                '------------------------------------------------------------------------------------------------------------------
                Dim strSQL As String

                ' With strOrderBy set to Nothing, the text ends with 'FROM [PosLoyaltyCardLogs]
                ' ORDER BY (SELECT NULL)'.
                strSQL = "SELECT " & _
                         "[CardLogID], [CardID], [CardLogTimestamp], " & _
                         "[SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], " & _
                         "[CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                         "FROM [PosLoyaltyCardLogs] " & _
                         "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                '------------------------------------------------------------------------------------------------------------------
                'Create command and fill data table
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSQL.CommandTimeout = 60

                    Using adData As New SqlDataAdapter(cmSQL)

                        'Fill table and return result
                        Dim dsResults As New clsDsPosLoyaltyCardLogs()
                        ' The rows go into the named table in the order the ORDER BY produced.
                        adData.Fill(dsResults, "PosLoyaltyCardLogs")
                        Return dsResults

                    End Using

                End Using
                '------------------------------------------------------------------------------------------------------------------

            Catch ex As System.Threading.ThreadAbortException
                'Record trace
                toTrace.Exception(ex)

                'We do not pass a thread aborted exception as this is a
                'controlled exception that indicates the thread termination flow.
                Throw

            Catch ex As Exception
                'Record trace
                toTrace.Exception(ex)

                'Throw to caller
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataSet: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

            End Try
        End Using
        '-------------------------------------------------------------------------------------------------------------------------------------------------------

    End Function

    ''' <summary>
    ''' Equality-filtered version of GetDataSet. The filter is built exactly as in GetDataTable, and
    ''' the rows land in the data set's 'PosLoyaltyCardLogs' table. A call with no SqlParameter
    ''' arguments resolves to the parameterless GetDataSet overload instead, which gives the same
    ''' rows.
    ''' </summary>
    Friend Shared Function GetDataSet( _
                ByVal scConnection As SqlConnection, _
                ByVal stTransaction As SqlTransaction, _
                ParamArray ByVal aspParams() As SqlParameter) As clsDsPosLoyaltyCardLogs

        '-------------------------------------------------------------------------------------------------------------------------------------------------------
        Using toTrace As New TraceObject()

            Try

                '------------------------------------------------------------------------------------------------------------------
                Dim strSQL As String
                Dim aspThisParam As SqlParameter

                '------------------------------------------------------------------------------------------------------------------
                'Build SQL with parameters based on supplied Values
                Dim astrParams As New List(Of String)()

                strSQL = "SELECT " & _
                         "[CardLogID], [CardID], [CardLogTimestamp], " & _
                         "[SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], " & _
                         "[CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                         "FROM [PosLoyaltyCardLogs]"

                For Each aspThisParam In aspParams

                    ' A name without '@' is rejected here and then wrapped by the general Catch
                    ' under the GetDataSet message.
                    If Not aspThisParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspThisParam.ParameterName)
                    End If

                    ' Example: '@CardLogID' gives '[CardLogID] = @CardLogID', which is the same
                    ' test that the Guid overloads of GetDataTable hard-code.
                    astrParams.Add("[" & aspThisParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspThisParam.ParameterName)

                Next

                ' Only a non-empty list adds WHERE, so an empty list leaves no dangling keyword.
                If astrParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrParams.ToArray(), " AND ")
                End If

                '------------------------------------------------------------------------------------------------------------------
                'Create command and fill data table
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSQL.CommandTimeout = 60
                    ' Attached after the text is built, so every placeholder in the WHERE clause
                    ' has a matching value.
                    cmSQL.Parameters.AddRange(aspParams)

                    Using adData As New SqlDataAdapter(cmSQL)

                        'Fill table and return result
                        Dim dsResults As New clsDsPosLoyaltyCardLogs()
                        ' Rows go into the 'PosLoyaltyCardLogs' table of the new data set, like
                        ' the other GetDataSet methods.
                        adData.Fill(dsResults, "PosLoyaltyCardLogs")
                        Return dsResults

                    End Using

                End Using
                '------------------------------------------------------------------------------------------------------------------

            Catch ex As System.Threading.ThreadAbortException
                'Record trace
                toTrace.Exception(ex)

                'We do not pass a thread aborted exception as this is a
                'controlled exception that indicates the thread termination flow.
                Throw

            Catch ex As Exception
                'Record trace
                toTrace.Exception(ex)

                'Throw to caller
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataSet: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

            End Try
        End Using
        '-------------------------------------------------------------------------------------------------------------------------------------------------------

    End Function

    ''' <summary>
    ''' Returns an equality-filtered data set sorted by strOrderBy. The sort text is appended
    ''' verbatim and must be a valid ORDER BY list.
    ''' </summary>
    Friend Shared Function GetDataSetSort( _
                ByVal strOrderBy As String, _
                ByVal scConnection As SqlConnection, _
                ByVal stTransaction As SqlTransaction, _
                ParamArray ByVal aspParams() As SqlParameter) As clsDsPosLoyaltyCardLogs

        '-------------------------------------------------------------------------------------------------------------------------------------------------------
        Using toTrace As New TraceObject()

            ' Equality filter as in GetDataSet, followed by the ORDER BY handling used in
            ' GetDataTableSort.
            Try

                '------------------------------------------------------------------------------------------------------------------
                Dim strSQL As String
                Dim aspThisParam As SqlParameter

                '------------------------------------------------------------------------------------------------------------------
                'Build SQL with parameters based on supplied Values
                Dim astrParams As New List(Of String)()

                strSQL = "SELECT " & _
                         "[CardLogID], [CardID], [CardLogTimestamp], " & _
                         "[SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], " & _
                         "[CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                         "FROM [PosLoyaltyCardLogs]"

                For Each aspThisParam In aspParams

                    If Not aspThisParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspThisParam.ParameterName)
                    End If

                    astrParams.Add("[" & aspThisParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspThisParam.ParameterName)

                Next

                If astrParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrParams.ToArray(), " AND ")
                End If

                ' Added only after the WHERE clause is complete. Example: '@CardID' with
                ' strOrderBy '[CardLogTimestamp]' gives '... WHERE [CardID] = @CardID ORDER BY
                ' [CardLogTimestamp]'.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                '------------------------------------------------------------------------------------------------------------------
                'Create command and fill data table
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSQL.CommandTimeout = 60
                    ' The sort text needs no parameter; only the filter values are attached.
                    cmSQL.Parameters.AddRange(aspParams)

                    Using adData As New SqlDataAdapter(cmSQL)

                        'Fill table and return result
                        Dim dsResults As New clsDsPosLoyaltyCardLogs()
                        adData.Fill(dsResults, "PosLoyaltyCardLogs")
                        Return dsResults

                    End Using

                End Using
                '------------------------------------------------------------------------------------------------------------------

            Catch ex As System.Threading.ThreadAbortException
                'Record trace
                toTrace.Exception(ex)

                'We do not pass a thread aborted exception as this is a
                'controlled exception that indicates the thread termination flow.
                Throw

            Catch ex As Exception
                'Record trace
                toTrace.Exception(ex)

                'Throw to caller
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataSet: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

            End Try
        End Using
        '-------------------------------------------------------------------------------------------------------------------------------------------------------

    End Function

    ''' <summary>
    ''' The data-set form of GetDataTableLike: string-valued parameters use LIKE, everything else
    ''' uses '=', and all tests are ANDed.
    ''' </summary>
    Friend Shared Function GetDataSetLike( _
                ByVal scConnection As SqlConnection, _
                ByVal stTransaction As SqlTransaction, _
                ParamArray ByVal aspParams() As SqlParameter) As clsDsPosLoyaltyCardLogs

        '-------------------------------------------------------------------------------------------------------------------------------------------------------
        Using toTrace As New TraceObject()

            Try

                '------------------------------------------------------------------------------------------------------------------
                Dim strSQL As String
                Dim aspThisParam As SqlParameter

                '------------------------------------------------------------------------------------------------------------------
                'Build SQL with parameters based on supplied Values
                Dim astrParams As New List(Of String)()

                strSQL = "SELECT " & _
                         "[CardLogID], [CardID], [CardLogTimestamp], " & _
                         "[SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], " & _
                         "[CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                         "FROM [PosLoyaltyCardLogs]"

                For Each aspThisParam In aspParams

                    If Not aspThisParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspThisParam.ParameterName)
                    End If

                    ' The runtime type of Value decides the operator, so a parameter whose Value
                    ' is still Nothing when this runs gets '='.
                    If TypeOf (aspThisParam.Value) Is String Then
                        astrParams.Add("[" & aspThisParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspThisParam.ParameterName)
                    Else
                        astrParams.Add("[" & aspThisParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspThisParam.ParameterName)
                    End If

                Next

                If astrParams.Count > 0 Then
                    ' Example: '@SaleID' holding 'A_1' gives '[SaleID] LIKE @SaleID', where '_'
                    ' matches any single character.
                    strSQL &= " WHERE " & Join(astrParams.ToArray(), " AND ")
                End If

                '------------------------------------------------------------------------------------------------------------------
                'Create command and fill data table
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmSQL.CommandTimeout = 60
                    ' The values are sent as given; wildcard matching happens only on the server.
                    cmSQL.Parameters.AddRange(aspParams)

                    Using adData As New SqlDataAdapter(cmSQL)

                        'Fill table and return result
                        Dim dsResults As New clsDsPosLoyaltyCardLogs()
                        ' Filled into the named 'PosLoyaltyCardLogs' table, which is created if
                        ' the data set lacks it.
                        adData.Fill(dsResults, "PosLoyaltyCardLogs")
                        Return dsResults

                    End Using

                End Using
                '------------------------------------------------------------------------------------------------------------------

            Catch ex As System.Threading.ThreadAbortException
                'Record trace
                toTrace.Exception(ex)

                'We do not pass a thread aborted exception as this is a
                'controlled exception that indicates the thread termination flow.
                Throw

            Catch ex As Exception
                'Record trace
                toTrace.Exception(ex)

                'Throw to caller
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataSet: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

            End Try
        End Using
        '-------------------------------------------------------------------------------------------------------------------------------------------------------

    End Function

    ''' <summary>
    ''' Combines the LIKE filtering of GetDataSetLike with a sort. This is the data-set counterpart
    ''' of GetDataTableLikeSort.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort( _
                ByVal strOrderBy As String, _
                ByVal scConnection As SqlConnection, _
                ByVal stTransaction As SqlTransaction, _
                ParamArray ByVal aspParams() As SqlParameter) As clsDsPosLoyaltyCardLogs

        '-------------------------------------------------------------------------------------------------------------------------------------------------------
        Using toTrace As New TraceObject()

            Try

                '------------------------------------------------------------------------------------------------------------------
                Dim strSQL As String
                Dim aspThisParam As SqlParameter

                '------------------------------------------------------------------------------------------------------------------
                'Build SQL with parameters based on supplied Values
                Dim astrParams As New List(Of String)()

                strSQL = "SELECT " & _
                         "[CardLogID], [CardID], [CardLogTimestamp], " & _
                         "[SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], " & _
                         "[CardLogDollarsRedeemed], [CardLogPointsRedeemed] " & _
                         "FROM [PosLoyaltyCardLogs]"

                For Each aspThisParam In aspParams

                    If Not aspThisParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspThisParam.ParameterName)
                    End If

                    ' Strings use LIKE, and all other value types use '='. This choice is made
                    ' separately for each parameter, so one call can mix both kinds of test.
                    If TypeOf (aspThisParam.Value) Is String Then
                        astrParams.Add("[" & aspThisParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & aspThisParam.ParameterName)
                    Else
                        astrParams.Add("[" & aspThisParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & aspThisParam.ParameterName)
                    End If

                Next

                ' The WHERE clause is finished here so that the ORDER BY can follow it.
                If astrParams.Count > 0 Then
                    strSQL &= " WHERE " & Join(astrParams.ToArray(), " AND ")
                End If

                ' The sort is appended last.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                '------------------------------------------------------------------------------------------------------------------
                'Create command and fill data table
                Using cmSQL As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Sixty seconds, as in every method here; a LIKE pattern that starts with '%'
                    ' may scan the whole table.
                    cmSQL.CommandTimeout = 60
                    ' Only the filter parameters are added, in the same order they were written
                    ' into the WHERE clause.
                    cmSQL.Parameters.AddRange(aspParams)

                    Using adData As New SqlDataAdapter(cmSQL)

                        'Fill table and return result
                        Dim dsResults As New clsDsPosLoyaltyCardLogs()
                        adData.Fill(dsResults, "PosLoyaltyCardLogs")
                        ' Returning disposes the adapter and the command before the data set
                        ' reaches the caller.
                        Return dsResults

                    End Using

                End Using
                '------------------------------------------------------------------------------------------------------------------

            Catch ex As System.Threading.ThreadAbortException
                'Record trace
                toTrace.Exception(ex)

                'We do not pass a thread aborted exception as this is a
                'controlled exception that indicates the thread termination flow.
                Throw

            Catch ex As Exception
                'Record trace
                toTrace.Exception(ex)

                'Throw to caller
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataSet: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)

            End Try
        End Using
        '-------------------------------------------------------------------------------------------------------------------------------------------------------

    End Function

End Class

' Builds and runs SELECT queries against the [ACCESS] table, always reading the same three
' columns, and hands back the result as a typed dataset, a typed table or a single typed row.
' Filters come either as one Long id bound to @fldAccessID, or as a ParamArray of SqlParameters
' whose names become the column names of conditions joined with AND. In the Like variants those
' conditions use LIKE for string values. The Sort variants append the caller's ORDER BY text, and
' the overloads that take a SqlTransaction enlist their command in it. Each method runs inside a
' TraceObject scope and passes any exception to it; thread aborts are rethrown unchanged, and any
' other failure is wrapped in an ApplicationException that names the method and the table.
Partial Public NotInheritable Class clsDbACCESS

    ''' <summary>
    ''' Retrieves a list of clsDrACCESS objects.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection.</param>
    ''' <param name="aspParams">Variable number of SqlParameter objects.</param>
    ''' <returns>A clsDsACCESS object containing the retrieved clsDtACCESS object.</returns>
    ''' <remarks>Throws an exception if an error occurs.</remarks>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsACCESS
        ' PERF
        Using T As New TraceObject

            ' Builds the query text from the parameter names, binds the caller's parameters to it
            ' and fills a new clsDsACCESS. With no parameters the query has no WHERE and every row
            ' of [ACCESS] is returned.
            Try
                Dim strSelectStatement As String
                ' Holds one condition per parameter, and stays empty when aspParams has no
                ' elements.
                Dim libWhereClauses As New List(Of String)

                ' Every method in this class selects these same three columns in this order, so
                ' the typed table and row classes always receive the same shape.
                strSelectStatement = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                                     "FROM [ACCESS]"
                ' NB!! SqlParameter.ParameterName without the leading '@' must match the [ColumnName]s exactly.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' The check runs inside the Try, so a name such as "fldAccessID" without '@'
                    ' reaches the caller as the wrapped ApplicationException below, with this
                    ' message after the "Error retrieving data" prefix.
                    If (spParam.ParameterName.StartsWith("@") = False) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Trim removes '@' from both ends, so "@fldAccessDescription" yields the
                    ' clause "[fldAccessDescription] = @fldAccessDescription". The value itself
                    ' never enters the SQL text; it is sent separately as a parameter.
                    libWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Two parameters, @fldAccessActive and @fldAccessID, give " WHERE
                ' [fldAccessActive] = @fldAccessActive AND [fldAccessID] = @fldAccessID", so every
                ' condition must hold. The clauses keep the ParamArray order.
                If (libWhereClauses.Count > 0) Then strSelectStatement &= " WHERE " & Join(libWhereClauses.ToArray, " AND ")

                ' The command is given only the connection, not a transaction. SqlClient expects a
                ' command on a connection with a pending local transaction to carry that
                ' transaction, so such callers use the overloads that take stTransaction.
                Using scmSelect As New SqlClient.SqlCommand(strSelectStatement, scConnection)
                    ' Five seconds; a query that runs longer fails with a SqlException timeout,
                    ' which is wrapped like any other error.
                    scmSelect.CommandTimeout = 5
                    ' The caller's own SqlParameter objects join this command's collection. Each
                    ' one is matched to its placeholder by name, so the names checked above are
                    ' exactly the ones the server binds.
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scmSelect)
                        ' A fresh typed dataset is created per call. Fill opens the connection if
                        ' it is closed and closes it again afterwards, but leaves an already open
                        ' connection open.
                        Dim dsParameters As New clsDsACCESS
                        ' Fill the DataSet.
                        sdaSqlDataAdapter.Fill(dsParameters, "ACCESS")
                        ' Returning from inside the Using blocks still disposes the adapter and
                        ' the command, while the filled dataset goes to the caller.
                        Return dsParameters
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                ' Thread aborts are caught before the general handler, so they propagate unchanged
                ' rather than being wrapped; the bare Throw keeps the original stack trace.
                ' Swapping the two Catch blocks would change this.
                T.Exception(ex)
                Throw

            Catch ex As Exception
                T.Exception(ex)
                ' The original exception is kept as InnerException and its message is appended
                ' after the table name, so the caller gets both the context and the cause.
                Throw New ApplicationException("clsDbACCESS.GetDataSet: Error retrieving data from " & _
                                               "table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using ' PERF

    End Function

    ''' <summary>
    ''' Retrieves a list of clsDrACCESS objects.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection.</param>
    ''' <param name="aspParams">Variable number of SqlParameter objects.</param>
    ''' <returns>A clsDsACCESS object containing the retrieved clsDtACCESS object.</returns>
    ''' <remarks>Throws an exception if an error occurs.</remarks>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsACCESS
        ' PERF
        Using T As New TraceObject

            ' Applies the same filtering as GetDataSet with parameters, then appends the caller's
            ' sort text after the WHERE clause, the only position SQL allows for it.
            Try
                Dim strSelectStatement As String
                Dim libWhereClauses As New List(Of String)

                strSelectStatement = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                                     "FROM [ACCESS]"
                ' NB!! SqlParameter.ParameterName without the leading '@' must match the [ColumnName]s exactly.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If (spParam.ParameterName.StartsWith("@") = False) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    libWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If (libWhereClauses.Count > 0) Then strSelectStatement &= " WHERE " & Join(libWhereClauses.ToArray, " AND ")
                ' strOrderBy goes in verbatim, so it must be valid ORDER BY text over the selected
                ' columns, such as "[fldAccessDescription] DESC". An empty string leaves a bare
                ' ORDER BY that the server rejects, and the caller sees that rejection as the
                ' wrapped ApplicationException.
                strSelectStatement &= " ORDER BY " & strOrderBy

                Using scmSelect As New SqlClient.SqlCommand(strSelectStatement, scConnection)
                    scmSelect.CommandTimeout = 5
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scmSelect)
                        Dim dsParameters As New clsDsACCESS
                        ' Fill the DataSet.
                        sdaSqlDataAdapter.Fill(dsParameters, "ACCESS")
                        Return dsParameters
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                T.Exception(ex)
                Throw

            Catch ex As Exception
                T.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataSet: Error retrieving data from " & _
                                               "table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using ' PERF

    End Function

    ''' <summary>
    ''' Retrieves a list of clsDrACCESS objects.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection.</param>
    ''' <param name="aspParams">Variable number of SqlParameter objects.</param>
    ''' <returns>A clsDsACCESS object containing the retrieved clsDtACCESS object.</returns>
    ''' <remarks>Throws an exception if an error occurs.</remarks>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsACCESS
        ' PERF
        Using T As New TraceObject

            ' Works like GetDataSet with parameters, except that the operator of each condition
            ' depends on the parameter's value.
            Try
                Dim strSelectStatement As String
                Dim libWhereClauses As New List(Of String)

                strSelectStatement = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                                     "FROM [ACCESS]"
                ' NB!! SqlParameter.ParameterName without the leading '@' must match the [ColumnName]s exactly.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If (spParam.ParameterName.StartsWith("@") = False) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The choice rests on the runtime type of Value, not on SqlDbType. A String
                    ' value such as "%admin%" gives "[fldAccessDescription] LIKE
                    ' @fldAccessDescription", so the caller must put any wildcards into the value.
                    ' A string without wildcards matches much as equality would.
                    If TypeOf spParam.Value Is String Then
                        libWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Values that are not strings, such as a Long, a Boolean, Nothing or
                        ' DBNull.Value, fall through to "=".
                        libWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' A mixed example: @fldAccessDescription = "A%" and @fldAccessActive = True give "
                ' WHERE [fldAccessDescription] LIKE @fldAccessDescription AND [fldAccessActive] =
                ' @fldAccessActive".
                If (libWhereClauses.Count > 0) Then strSelectStatement &= " WHERE " & Join(libWhereClauses.ToArray, " AND ")

                Using scmSelect As New SqlClient.SqlCommand(strSelectStatement, scConnection)
                    scmSelect.CommandTimeout = 5
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scmSelect)
                        Dim dsParameters As New clsDsACCESS
                        ' Fill the DataSet.
                        sdaSqlDataAdapter.Fill(dsParameters, "ACCESS")
                        Return dsParameters
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                T.Exception(ex)
                Throw

            Catch ex As Exception
                T.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataSet: Error retrieving data from " & _
                                               "table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using ' PERF

    End Function

    ''' <summary>
    ''' Retrieves a list of clsDrACCESS objects.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection.</param>
    ''' <param name="aspParams">Variable number of SqlParameter objects.</param>
    ''' <returns>A clsDsACCESS object containing the retrieved clsDtACCESS object.</returns>
    ''' <remarks>Throws an exception if an error occurs.</remarks>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsACCESS
        ' PERF
        Using T As New TraceObject

            ' Combines the LIKE-or-equality choice of GetDataSetLike with the verbatim ORDER BY of
            ' GetDataSetSort.
            Try
                Dim strSelectStatement As String
                Dim libWhereClauses As New List(Of String)

                strSelectStatement = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                                     "FROM [ACCESS]"
                ' NB!! SqlParameter.ParameterName without the leading '@' must match the [ColumnName]s exactly.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If (spParam.ParameterName.StartsWith("@") = False) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        libWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        libWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If (libWhereClauses.Count > 0) Then strSelectStatement &= " WHERE " & Join(libWhereClauses.ToArray, " AND ")
                ' ORDER BY is appended even when there are no parameters, giving "... FROM
                ' [ACCESS] ORDER BY " followed by strOrderBy, so the whole table comes back
                ' sorted.
                strSelectStatement &= " ORDER BY " & strOrderBy

                Using scmSelect As New SqlClient.SqlCommand(strSelectStatement, scConnection)
                    scmSelect.CommandTimeout = 5
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scmSelect)
                        Dim dsParameters As New clsDsACCESS
                        ' Fill the DataSet.
                        sdaSqlDataAdapter.Fill(dsParameters, "ACCESS")
                        Return dsParameters
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                T.Exception(ex)
                Throw

            Catch ex As Exception
                T.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataSet: Error retrieving data from " & _
                                               "table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using ' PERF

    End Function

    ''' <summary>
    ''' Fetches the rows whose [fldAccessID] equals the given id into a new clsDsACCESS. The query
    ''' text is fixed and the id is bound as a parameter, so no name checks are needed. When nothing
    ''' matches, Fill adds no rows and the dataset is still returned, never Nothing.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldAccessID As Long) As clsDsACCESS
        ' PERF
        Using T As New TraceObject

            Try
                Dim strSelectStatement As String

                strSelectStatement = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                                     "FROM [ACCESS] " & _
                                     "WHERE [fldAccessID] = @fldAccessID"

                Using scmSelect As New SqlClient.SqlCommand(strSelectStatement, scConnection)
                    scmSelect.CommandTimeout = 5
                    ' AddWithValue infers the SQL type from the Long argument, so @fldAccessID is
                    ' sent as bigint.
                    scmSelect.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scmSelect)
                        Dim dsParameters As New clsDsACCESS
                        ' Fill the DataSet.
                        sdaSqlDataAdapter.Fill(dsParameters, "ACCESS")
                        Return dsParameters
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                T.Exception(ex)
                Throw

            Catch ex As Exception
                T.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataSet: Error retrieving data from " & _
                                               "table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using ' PERF

    End Function

    ''' <summary>
    ''' Retrieves a list of clsDrACCESS objects.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection.</param>
    ''' <param name="strOrderBy">The SQL "Order By" string to order the return clsDataSet with.</param>
    ''' <returns>A clsDsACCESS object containing the retrieved clsDtACCESS object.</returns>
    ''' <remarks>Throws an exception if an error occurs.</remarks>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldAccessID As Long) As clsDsACCESS
        ' PERF
        Using T As New TraceObject

            ' Uses the same id filter as the GetDataSet overload that takes a Long, with
            ' strOrderBy appended verbatim after the WHERE clause. The ordering only matters when
            ' more than one row shares the id.
            Try
                Dim strSelectStatement As String

                ' The space after "@fldAccessID " separates the parameter from ORDER BY; without
                ' it the two words would run together into a single, wrong parameter name.
                strSelectStatement = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                                     "FROM [ACCESS] " & _
                                     "WHERE [fldAccessID] = @fldAccessID " & _
                                     "ORDER BY " & strOrderBy

                Using scmSelect As New SqlClient.SqlCommand(strSelectStatement, scConnection)
                    scmSelect.CommandTimeout = 5
                    scmSelect.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scmSelect)
                        Dim dsParameters As New clsDsACCESS
                        ' Fill the DataSet.
                        sdaSqlDataAdapter.Fill(dsParameters, "ACCESS")
                        Return dsParameters
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                T.Exception(ex)
                Throw

            Catch ex As Exception
                T.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataSet: Error retrieving data from " & _
                                               "table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using ' PERF

    End Function

    ''' <summary>
    ''' Runs the same id query as the GetDataSet overload that takes a Long and returns the same
    ''' kind of dataset; only the method name in the wrapped error message differs.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldAccessID As Long) As clsDsACCESS
        ' PERF
        Using T As New TraceObject

            Try
                Dim strSelectStatement As String

                strSelectStatement = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                                     "FROM [ACCESS] " & _
                                     "WHERE [fldAccessID] = @fldAccessID"

                Using scmSelect As New SqlClient.SqlCommand(strSelectStatement, scConnection)
                    scmSelect.CommandTimeout = 5
                    scmSelect.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scmSelect)
                        Dim dsParameters As New clsDsACCESS
                        ' Fill the DataSet.
                        sdaSqlDataAdapter.Fill(dsParameters, "ACCESS")
                        Return dsParameters
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                T.Exception(ex)
                Throw

            Catch ex As Exception
                T.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetRecord: Error retrieving data from " & _
                                               "table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using ' PERF

    End Function

    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsACCESS
        ' PERF
        Using T As New TraceObject

            Try
                Dim strSelectStatement As String
                Dim libWhereClauses As New List(Of String)

                strSelectStatement = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                                     "FROM [ACCESS]"
                ' NB!! SqlParameter.ParameterName without the leading '@' must match the [ColumnName]s exactly.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If (spParam.ParameterName.StartsWith("@") = False) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    libWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If (libWhereClauses.Count > 0) Then strSelectStatement &= " WHERE " & Join(libWhereClauses.ToArray, " AND ")

                Using scmSelect As New SqlClient.SqlCommand(strSelectStatement, scConnection)
                    scmSelect.CommandTimeout = 5
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scmSelect)
                        Dim dsParameters As New clsDsACCESS
                        ' Fill the DataSet.
                        sdaSqlDataAdapter.Fill(dsParameters, "ACCESS")
                        Return dsParameters
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                T.Exception(ex)
                Throw

            Catch ex As Exception
                T.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetRecord: Error retrieving data from " & _
                                               "table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using ' PERF

    End Function

    ''' <summary>
    ''' Follows the GetDataSetLike rules: string values are compared with LIKE, all other values
    ''' with "=", and the conditions are joined with AND. Errors carry the GetRecord prefix.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsACCESS
        ' PERF
        Using T As New TraceObject

            Try
                Dim strSelectStatement As String
                Dim libWhereClauses As New List(Of String)

                strSelectStatement = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                                     "FROM [ACCESS]"
                ' NB!! SqlParameter.ParameterName without the leading '@' must match the [ColumnName]s exactly.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If (spParam.ParameterName.StartsWith("@") = False) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        libWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        libWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If (libWhereClauses.Count > 0) Then strSelectStatement &= " WHERE " & Join(libWhereClauses.ToArray, " AND ")

                Using scmSelect As New SqlClient.SqlCommand(strSelectStatement, scConnection)
                    scmSelect.CommandTimeout = 5
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scmSelect)
                        Dim dsParameters As New clsDsACCESS
                        ' Fill the DataSet.
                        sdaSqlDataAdapter.Fill(dsParameters, "ACCESS")
                        Return dsParameters
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                T.Exception(ex)
                Throw

            Catch ex As Exception
                T.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetRecord: Error retrieving data from " & _
                                               "table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using ' PERF

    End Function

    ''' <summary>
    ''' Reads the whole [ACCESS] table on the caller's connection inside stTransaction and returns
    ''' its first row, or Nothing when the table is empty. There is no ORDER BY, so which row comes
    ''' first is whatever order the server returns.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDrACCESS
        ' PERF
        Using T As New TraceObject

            Dim drReturn As clsDrACCESS = Nothing

            Try
                Dim strSelectStatement As String

                strSelectStatement = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                                     "FROM [ACCESS]"

                ' Passing stTransaction to the command lets this read run on a connection that has
                ' a pending local transaction, which SqlClient requires the command to carry.
                Using scmSelect As New SqlClient.SqlCommand(strSelectStatement, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 5
                    Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scmSelect)
                        ' Fills a typed clsDtACCESS directly rather than a dataset; only Rows(0)
                        ' is kept from it.
                        Using dtParameters As New clsDtACCESS
                            ' Fill the DataTable.
                            sdaSqlDataAdapter.Fill(dtParameters)
                            ' In the empty case drReturn stays Nothing, so callers must test for
                            ' Nothing before reading any column.
                            If dtParameters.Rows.Count > 0 Then
                                drReturn = dtParameters.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
                ' By this point the Using blocks have closed, so the command, the adapter and the
                ' table have all been disposed before the row is handed back.
                Return drReturn

            Catch ex As Threading.ThreadAbortException
                T.Exception(ex)
                Throw

            Catch ex As Exception
                T.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataRow: Error retrieving data from " & _
                                               "table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using ' PERF

    End Function

    ''' <summary>
    ''' Applies the same '@'-named equality filter as GetDataSet inside stTransaction, and returns
    ''' only the first matching row, or Nothing.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrACCESS
        ' PERF
        Using T As New TraceObject

            Dim drReturn As clsDrACCESS = Nothing

            Try
                Dim strSelectStatement As String
                Dim libWhereClauses As New List(Of String)

                strSelectStatement = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                                     "FROM [ACCESS]"
                ' NB!! SqlParameter.ParameterName without the leading '@' must match the [ColumnName]s exactly.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If (spParam.ParameterName.StartsWith("@") = False) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    libWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If (libWhereClauses.Count > 0) Then strSelectStatement &= " WHERE " & Join(libWhereClauses.ToArray, " AND ")

                Using scmSelect As New SqlClient.SqlCommand(strSelectStatement, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 5
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scmSelect)
                        Using dtParameters As New clsDtACCESS
                            ' Fill the DataTable.
                            sdaSqlDataAdapter.Fill(dtParameters)
                            ' With several matches, for example when filtering only on
                            ' @fldAccessActive, the other rows are dropped. Which row is first
                            ' depends on server order, since no ORDER BY is added.
                            If dtParameters.Rows.Count > 0 Then
                                drReturn = dtParameters.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
                Return drReturn

            Catch ex As Threading.ThreadAbortException
                T.Exception(ex)
                Throw

            Catch ex As Exception
                T.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataRow: Error retrieving data from " & _
                                               "table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using ' PERF

    End Function


    ''' <summary>
    ''' Returns a single row using the GetDataSetLike rules within stTransaction. String values use
    ''' LIKE, so a pattern such as "A%" returns the first of possibly many matching rows, or
    ''' Nothing.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrACCESS
        ' PERF
        Using T As New TraceObject

            Dim drReturn As clsDrACCESS = Nothing

            Try
                Dim strSelectStatement As String
                Dim libWhereClauses As New List(Of String)

                strSelectStatement = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                                     "FROM [ACCESS]"
                ' NB!! SqlParameter.ParameterName without the leading '@' must match the [ColumnName]s exactly.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If (spParam.ParameterName.StartsWith("@") = False) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        libWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        libWhereClauses.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If (libWhereClauses.Count > 0) Then strSelectStatement &= " WHERE " & Join(libWhereClauses.ToArray, " AND ")

                Using scmSelect As New SqlClient.SqlCommand(strSelectStatement, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 5
                    scmSelect.Parameters.AddRange(aspParams)
                    Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scmSelect)
                        Using dtParameters As New clsDtACCESS
                            ' Fill the DataTable.
                            sdaSqlDataAdapter.Fill(dtParameters)
                            If dtParameters.Rows.Count > 0 Then
                                drReturn = dtParameters.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
                Return drReturn

            Catch ex As Threading.ThreadAbortException
                T.Exception(ex)
                Throw

            Catch ex As Exception
                T.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataRow: Error retrieving data from " & _
                                               "table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using ' PERF

    End Function

    ''' <summary>
    ''' Looks up one row by id inside stTransaction. drReturn stays Nothing when no row has that
    ''' [fldAccessID].
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldAccessID As Long) As clsDrACCESS
        ' PERF
        Using T As New TraceObject

            Dim drReturn As clsDrACCESS = Nothing

            Try
                Dim strSelectStatement As String

                strSelectStatement = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                                     "FROM [ACCESS] " & _
                                     "WHERE [fldAccessID] = @fldAccessID"

                Using scmSelect As New SqlClient.SqlCommand(strSelectStatement, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 5
                    scmSelect.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scmSelect)
                        Using dtParameters As New clsDtACCESS
                            ' Fill the DataTable.
                            sdaSqlDataAdapter.Fill(dtParameters)
                            If dtParameters.Rows.Count > 0 Then
                                drReturn = dtParameters.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
                Return drReturn

            Catch ex As Threading.ThreadAbortException
                T.Exception(ex)
                Throw

            Catch ex As Exception
                T.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataRow: Error retrieving data from " & _
                                               "table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using ' PERF

    End Function

    ''' <summary>
    ''' Returns every row of [ACCESS] in a new clsDtACCESS, read within stTransaction. An empty
    ''' table gives an empty clsDtACCESS, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDtACCESS
        ' PERF
        Using T As New TraceObject

            Try
                Dim strSelectStatement As String

                strSelectStatement = "SELECT [fldAccessID], [fldAccessDescription], [fldAccessActive] " & _
                                     "FROM [ACCESS]"

                Using scmSelect As New SqlClient.SqlCommand(strSelectStatement, scConnection, stTransaction)
                    scmSelect.CommandTimeout = 5
                    Using sdaSqlDataAdapter As New SqlClient.SqlDataAdapter(scmSelect)
                        ' Unlike in the GetDataRow overloads, the table is not in a Using block
                        ' here, because it is the return value and must outlive this method.
                        Dim dtParameters As New clsDtACCESS
                        ' Fill the DataTable.
                        sdaSqlDataAdapter.Fill(dtParameters)
                        Return dtParameters
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                T.Exception(ex)
                Throw

            Catch ex As Exception
                T.Exception(ex)
                Throw New ApplicationException("clsDbACCESS.GetDataTable: Error retrieving data from " & _
                                               "table ""ACCESS"": " & ex.Message, ex)

            End Try

        End Using ' PERF

    End Function

End Class

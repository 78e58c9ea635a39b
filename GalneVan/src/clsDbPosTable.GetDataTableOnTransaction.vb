' Reads rows of the PosTable table through SqlClient and returns them as the typed clsDsPosTable
' DataSet, a clsDtPosTable table, or a single clsDrPosTable row. Every method follows the same
' path: build a SELECT of the six columns, optionally add a WHERE clause and an ORDER BY, run it
' through a SqlDataAdapter with a 60-second timeout, and return what Fill produced. The WHERE
' clause comes either from a PosTableID or from the caller's SqlParameters. The methods share no
' state; the caller owns the connection and any transaction, and overloads taking a SqlTransaction
' enlist their command in it. Each call runs inside a modPerformance.TraceObject, which receives
' any exception before it is rethrown, with everything except ThreadAbortException wrapped in an
' ApplicationException.
Imports System.Threading

#Region "Class clsDbPosTable"

Partial Public NotInheritable Class clsDbPosTable

#Region "Custom Code below this line"

#End Region

#Region "Component Designer generated code below this line"

    ''' <summary>Retrieve the data specified by the primary key from table "PosTable" into a strongly-typed DataSet</summary>
    ''' <param name="scConnection">Connection</param>
    ''' <param name="guidPosTableID">Unique identifier</param>
    ''' <returns>DataSet containing the requested data</returns>
    Friend Shared Function GetDataSet( _
                            ByVal scConnection As SqlClient.SqlConnection, _
                            ByVal guidPosTableID As System.Guid _
                            ) As clsDsPosTable

        ' The trace object spans the whole body, so it is disposed on the normal return and on
        ' every throw, and it is still in scope inside both Catch blocks, where it is handed the
        ' exception before anything is rethrown.
        Using tcTracing As New modPerformance.TraceObject()

            Try

                ' The key travels as the @PosTableID parameter, not as text inside the statement;
                ' the filter is on PosTableID alone, so the result is whatever rows carry that
                ' identifier.
                Dim strSQL As String = "SELECT [PosTableID], [Location], [Name], " & _
                            "[Capacity], [Active], [SortOrder] FROM [PosTable] " & _
                            "WHERE [PosTableID] = @PosTableID"

                ' No transaction is given to this command, so it can only run on a connection
                ' without a pending local transaction; SqlClient refuses to execute a command
                ' lacking that transaction on a connection that has one.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                    ' The limit covers the execution behind Fill; exceeding it raises a
                    ' SqlException, which reaches the general Catch below and comes back wrapped.
                    scCommand.CommandTimeout = 60   '0=No Limit

                    ' AddWithValue infers SqlDbType.UniqueIdentifier from the Guid and binds it to
                    ' the @PosTableID placeholder by name.
                    scCommand.Parameters.AddWithValue("@PosTableID", guidPosTableID)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        Dim dsDataSet As New clsDsPosTable()

                        ' Fill opens the connection if it is closed and closes it again
                        ' afterwards, but leaves an already open connection open; rows go into the
                        ' DataSet table named "PosTable", which Fill creates if the DataSet has no
                        ' table by that name.
                        sdaAdapter.Fill(dsDataSet, "PosTable")

                        ' Returning from inside the Using blocks still disposes the adapter and
                        ' the command first; the DataSet is not disposed and passes to the caller,
                        ' with no rows when nothing matched.
                        Return dsDataSet

                    End Using

                End Using

            Catch eException As Threading.ThreadAbortException

                ' This clause must stay ahead of the general Exception clause, or that clause
                ' would catch the abort first; here it is only recorded and rethrown with Throw,
                ' keeping its type and stack trace instead of being wrapped.
                tcTracing.Exception(eException)
                Throw

            Catch eException As Exception

                tcTracing.Exception(eException)
                ' Any other failure becomes an ApplicationException whose message is the label,
                ' the quoted table name and the original message, such as:
                ' clsDbPosTable.GetDataSet: Error retrieving data from table "PosTable": followed
                ' by that message. The original exception is kept as InnerException.
                Throw New ApplicationException(String.Concat("clsDbPosTable.GetDataSet: Error retrieving data from table ", """PosTable"":", " ", eException.Message), eException)

            End Try

        End Using

    End Function

    ''' <summary>Retrieve the data specified by the primary key from table "PosTable" into a strongly-typed DataSet</summary>
    ''' <param name="scConnection">Database connection</param>
    ''' <param name="strOrderBy">SQL ORDER BY clause</param>
    ''' <param name="guidPosTableID">Unique identifier</param>
    ''' <returns>DataSet containing the requested data</returns>
    Friend Shared Function GetDataSetSort( _
                            ByVal strOrderBy As String, _
                            ByVal scConnection As SqlClient.SqlConnection, _
                            ByVal guidPosTableID As System.Guid _
                            ) As clsDsPosTable

        Using tcTracing As New modPerformance.TraceObject()

            ' An empty or Nothing strOrderBy becomes ORDER BY (SELECT NULL), which SQL Server
            ' accepts as a valid clause that imposes no order, so the statement is well formed
            ' either way. For example, "[Name] DESC" yields "... WHERE [PosTableID] = @PosTableID
            ' ORDER BY [Name] DESC".
            Try

                ' strOrderBy is placed after ORDER BY exactly as given, for example "[SortOrder],
                ' [Name]".
                Dim strSQL As String = "SELECT [PosTableID], [Location], [Name], " & _
                            "[Capacity], [Active], [SortOrder] FROM [PosTable] " & _
                            "WHERE [PosTableID] = @PosTableID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Like GetDataSet, this command carries no transaction, so the same restriction
                ' applies to connections that have a pending transaction.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                    scCommand.CommandTimeout = 60   '0=No Limit

                    scCommand.Parameters.AddWithValue("@PosTableID", guidPosTableID)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        Dim dsDataSet As New clsDsPosTable()

                        ' Rows are added in the order the reader delivers them, so any ordering
                        ' from strOrderBy carries into the filled table.
                        sdaAdapter.Fill(dsDataSet, "PosTable")

                        Return dsDataSet

                    End Using

                End Using

            Catch eException As Threading.ThreadAbortException

                tcTracing.Exception(eException)
                Throw

            Catch eException As Exception

                tcTracing.Exception(eException)
                Throw New ApplicationException(String.Concat("clsDbPosTable.GetDataSet: Error retrieving data from table ", """PosTable"":", " ", eException.Message), eException)

            End Try

        End Using

    End Function


    ''' <summary>Return the data specified by the primary key from table "PosTable" into a strongly-typed DataSet</summary>
    ''' <param name="scConnection">Connection</param>
    ''' <param name="guidPosTableID">Unique identifier</param>
    ''' <returns>DataSet containing the requested data</returns>
    Friend Shared Function GetRecord( _
                            ByVal scConnection As SqlClient.SqlConnection, _
                            ByVal guidPosTableID As System.Guid _
                            ) As clsDsPosTable

        Using tcTracing As New modPerformance.TraceObject()

            Try

                ' This is the same statement and binding as GetDataSet. The result is a whole
                ' DataSet rather than a row, so callers read the first row of its "PosTable" table
                ' and must allow for that table being empty.
                Dim strSQL As String = "SELECT [PosTableID], [Location], [Name], " & _
                            "[Capacity], [Active], [SortOrder] FROM [PosTable] " & _
                            "WHERE [PosTableID] = @PosTableID"

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                    scCommand.CommandTimeout = 60   '0=No Limit

                    scCommand.Parameters.AddWithValue("@PosTableID", guidPosTableID)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        Dim dsDataSet As New clsDsPosTable()

                        ' Fill's connection handling is the same as in GetDataSet: a closed
                        ' connection is opened for the call and closed again afterwards.
                        sdaAdapter.Fill(dsDataSet, "PosTable")

                        Return dsDataSet

                    End Using

                End Using

            Catch eException As Threading.ThreadAbortException

                tcTracing.Exception(eException)
                Throw

            Catch eException As Exception

                tcTracing.Exception(eException)
                ' The wrapping matches the other methods: the label, the quoted table name, the
                ' original message, and the original exception as InnerException.
                Throw New ApplicationException(String.Concat("clsDbPosTable.GetRecord: Error retrieving data from table ", """PosTable"":", " ", eException.Message), eException)

            End Try

        End Using

    End Function

    ''' <summary>Return records based on a WHERE condition into a strongly-typed DataSet</summary>
    ''' <param name="scConnection">Connection</param>
    ''' <param name="aspParams">Parameters</param>
    ''' <returns>DataSet containing the requested data</returns>
    Friend Shared Function GetRecord( _
                            ByVal scConnection As SqlClient.SqlConnection, _
                            ByVal ParamArray aspParams() As SqlClient.SqlParameter _
                            ) As clsDsPosTable

        Using tcTracing As New modPerformance.TraceObject()

            Try
                ' Holds one condition per parameter; the conditions are joined only after every
                ' parameter name has passed the check below.
                Dim aList As New List(Of String)

                Dim strSQL As String = "SELECT [PosTableID], [Location], [Name], " & _
                            "[Capacity], [Active], [SortOrder] FROM [PosTable]"

                ' Calling with no parameters leaves aspParams as an empty array, so the loop does
                ' nothing, no WHERE is added, and every row of PosTable is returned.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' The check runs before anything reaches the server. The ApplicationException
                    ' thrown here is caught by the general Catch and wrapped again, so the caller
                    ' sees "clsDbPosTable.GetRecord: Error retrieving data from table "PosTable":
                    ' Parameter name missing leading '@'. Parameter: Location", with this
                    ' exception as InnerException.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The column name is the parameter name with '@' trimmed from both ends, so
                    ' each parameter must be named after a PosTable column. For example,
                    ' "@Capacity" gives "[Capacity] = @Capacity".
                    aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If aList.Count > 0 Then
                    ' Conditions are joined with AND in the order given; @Location and @Active
                    ' yield " WHERE [Location] = @Location AND [Active] = @Active".
                    strSQL = strSQL & " WHERE " & Join(aList.ToArray, " AND ")
                End If

                ' Only the values travel as parameters; the bracketed column names built above are
                ' part of the statement text.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                    scCommand.CommandTimeout = 60   '0=No Limit

                    ' AddRange puts the caller's own SqlParameter objects into this command. A
                    ' SqlParameter can belong to only one parameter collection, so those same
                    ' objects cannot be passed to a second call or to another command.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        Dim dsDataSet As New clsDsPosTable()

                        ' The filtered rows land in the DataSet's "PosTable" table, the same as in
                        ' the key-based overload.
                        sdaAdapter.Fill(dsDataSet, "PosTable")

                        Return dsDataSet

                    End Using

                End Using

            Catch eException As Threading.ThreadAbortException

                tcTracing.Exception(eException)
                Throw

            Catch eException As Exception

                tcTracing.Exception(eException)
                Throw New ApplicationException(String.Concat("clsDbPosTable.GetRecord: Error retrieving data from table ", """PosTable"":", " ", eException.Message), eException)

            End Try

        End Using

    End Function

    ''' <summary>Return records based on a WHERE condition into a strongly-typed DataSet</summary>
    ''' <param name="scConnection">Connection</param>
    ''' <param name="aspParams">Parameters</param>
    ''' <returns>DataSet containing the requested data</returns>
    Friend Shared Function GetRecordLike( _
                            ByVal scConnection As SqlClient.SqlConnection, _
                            ByVal ParamArray aspParams() As SqlClient.SqlParameter _
                            ) As clsDsPosTable

        Using tcTracing As New modPerformance.TraceObject()

            Try
                Dim aList As New List(Of String)

                Dim strSQL As String = "SELECT [PosTableID], [Location], [Name], " & _
                            "[Capacity], [Active], [SortOrder] FROM [PosTable]"

                ' Names are validated exactly as in GetRecord; only the operator chosen for each
                ' condition differs.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' String values are compared with LIKE, so % and _ in the value act as
                    ' wildcards. For example, "Bar%" for @Location matches every location that
                    ' starts with "Bar".
                    If TypeOf spParam.Value Is String Then
                        aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Every value that is not a String uses "=", including Nothing and
                        ' DBNull.Value, so Guid, numeric and Boolean filters still match exactly.
                        aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If aList.Count > 0 Then
                    ' Types can be mixed. For example, @Name = "T%" with @Active = True gives "
                    ' WHERE [Name] LIKE @Name AND [Active] = @Active".
                    strSQL = strSQL & " WHERE " & Join(aList.ToArray, " AND ")
                End If

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                    scCommand.CommandTimeout = 60   '0=No Limit

                    ' The same one-collection rule for SqlParameter objects applies here as in
                    ' GetRecord.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        Dim dsDataSet As New clsDsPosTable()

                        sdaAdapter.Fill(dsDataSet, "PosTable")

                        Return dsDataSet

                    End Using

                End Using

            Catch eException As Threading.ThreadAbortException

                tcTracing.Exception(eException)
                Throw

            Catch eException As Exception

                tcTracing.Exception(eException)
                ' A failure here carries the GetRecord label in its wrapped message.
                Throw New ApplicationException(String.Concat("clsDbPosTable.GetRecord: Error retrieving data from table ", """PosTable"":", " ", eException.Message), eException)

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Return the first record from table "PosTable"
    ''' 
    ''' </summary>
    ''' <param name="scConnection">Connection</param>
    ''' <param name="stTransaction">Transaction object</param>
    ''' <returns>Data row containing the requested data</returns>
    Friend Shared Function GetDataRow( _
                            ByVal scConnection As SqlClient.SqlConnection, _
                            ByVal stTransaction As SqlClient.SqlTransaction _
                            ) As clsDrPosTable

        Using tcTracing As New modPerformance.TraceObject()

            ' This stays Nothing unless Fill returns at least one row, so Nothing is how the
            ' caller learns the table is empty.
            Dim rrReturnRow As clsDrPosTable = Nothing

            Try

                Dim strSQL As String = "SELECT [PosTableID], [Location], [Name], " & _
                                "[Capacity], [Active], [SortOrder] " & _
                                "FROM [PosTable]"

                ' Passing stTransaction enlists the command in the caller's transaction, so the
                ' read sees that transaction's uncommitted changes. Nothing is accepted only when
                ' the connection has no pending local transaction.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scCommand.CommandTimeout = 60   '0=No Limit

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        ' The typed table is local to this call and is disposed when the call
                        ' exits; only its first row is handed out.
                        Using dtTable As New clsDtPosTable()

                            ' Fill loads every row the unfiltered query returns, even though only
                            ' the first is used.
                            sdaAdapter.Fill(dtTable)

                            If dtTable.Rows.Count > 0 Then
                                ' The query has no ORDER BY, so which row comes first is up to the
                                ' server. DirectCast throws InvalidCastException if the row is not
                                ' a clsDrPosTable, and that exception comes back wrapped like any
                                ' other failure.
                                rrReturnRow = DirectCast(dtTable.Rows(0), clsDrPosTable)
                            End If

                            Return rrReturnRow

                        End Using

                    End Using

                End Using

            Catch eException As Threading.ThreadAbortException

                tcTracing.Exception(eException)
                ' Rethrowing the abort with Throw keeps the original exception object, unwrapped,
                ' for the caller.
                Throw

            Catch eException As Exception

                tcTracing.Exception(eException)
                Throw New ApplicationException(String.Concat("clsDbPosTable.GetDataRow: Error retrieving data from table ", """PosTable"":", " ", eException.Message), eException)

            End Try

        End Using

    End Function


    ''' <summary>Return the first record from table "PosTable"
    ''' </summary>
    ''' <param name="scConnection">Connection</param>
    ''' <param name="stTransaction">Transaction object</param>
    ''' <param name="aspParams">Parameters</param>
    ''' <returns>Data row containing the requested data</returns>
    Friend Shared Function GetDataRow( _
                            ByVal scConnection As SqlClient.SqlConnection, _
                            ByVal stTransaction As SqlClient.SqlTransaction, _
                            ByVal ParamArray aspParams() As SqlClient.SqlParameter _
                            ) As clsDrPosTable

        Using tcTracing As New modPerformance.TraceObject()

            Dim rrReturnRow As clsDrPosTable = Nothing

            Try

                ' The WHERE clause is built as in GetRecord: each "@Column" parameter becomes
                ' "[Column] = @Column", and the conditions are joined with AND. With no
                ' parameters, this returns the first row of the whole table.
                Dim aList As New List(Of String)

                Dim strSQL As String = "SELECT [PosTableID], [Location], [Name], " & _
                                "[Capacity], [Active], [SortOrder] " & _
                                "FROM [PosTable]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If aList.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(aList.ToArray, " AND ")
                End If

                ' The command joins the caller's transaction, with the same requirement as the
                ' unfiltered GetDataRow.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scCommand.CommandTimeout = 60   '0=No Limit
                    ' The parameters are added only after the statement text is final; their names
                    ' must match the placeholders written into the WHERE clause.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        Using dtTable As New clsDtPosTable()

                            sdaAdapter.Fill(dtTable)

                            If dtTable.Rows.Count > 0 Then
                                ' When several rows match, the first one Fill returns is used and
                                ' the rest are discarded with the table.
                                rrReturnRow = DirectCast(dtTable.Rows(0), clsDrPosTable)
                            End If

                            Return rrReturnRow

                        End Using

                    End Using

                End Using

            Catch eException As Threading.ThreadAbortException

                tcTracing.Exception(eException)
                Throw

            Catch eException As Exception

                tcTracing.Exception(eException)
                Throw New ApplicationException(String.Concat("clsDbPosTable.GetDataRow: Error retrieving data from table ", """PosTable"":", " ", eException.Message), eException)

            End Try

        End Using

    End Function


    ''' <summary>Return the first record from table "PosTable"
    ''' </summary>
    ''' <param name="scConnection">Connection</param>
    ''' <param name="stTransaction">Transaction object</param>
    ''' <param name="aspParams">Parameters</param>
    ''' <returns>Data row containing the requested data</returns>
    Friend Shared Function GetDataRowLike( _
                            ByVal scConnection As SqlClient.SqlConnection, _
                            ByVal stTransaction As SqlClient.SqlTransaction, _
                            ByVal ParamArray aspParams() As SqlClient.SqlParameter _
                            ) As clsDrPosTable

        Using tcTracing As New modPerformance.TraceObject()

            Dim rrReturnRow As clsDrPosTable = Nothing

            Try

                Dim aList As New List(Of String)

                Dim strSQL As String = "SELECT [PosTableID], [Location], [Name], " & _
                                "[Capacity], [Active], [SortOrder] " & _
                                "FROM [PosTable]"

                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' With string values switched to LIKE, @Name = "Table 1%" returns the first
                    ' row whose Name starts with "Table 1", while non-string values still use "=".
                    If TypeOf spParam.Value Is String Then
                        aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If aList.Count > 0 Then
                    ' With no parameters there is no WHERE clause, and the result is the same as
                    ' the unfiltered GetDataRow.
                    strSQL = strSQL & " WHERE " & Join(aList.ToArray, " AND ")
                End If

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scCommand.CommandTimeout = 60   '0=No Limit
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        Using dtTable As New clsDtPosTable()

                            sdaAdapter.Fill(dtTable)

                            If dtTable.Rows.Count > 0 Then
                                ' The result is the first matching row, or Nothing when the
                                ' pattern matches no row.
                                rrReturnRow = DirectCast(dtTable.Rows(0), clsDrPosTable)
                            End If

                            Return rrReturnRow

                        End Using

                    End Using

                End Using

            Catch eException As Threading.ThreadAbortException

                tcTracing.Exception(eException)
                Throw

            Catch eException As Exception

                tcTracing.Exception(eException)
                ' Failures carry the GetDataRow label and keep the original exception as
                ' InnerException.
                Throw New ApplicationException(String.Concat("clsDbPosTable.GetDataRow: Error retrieving data from table ", """PosTable"":", " ", eException.Message), eException)

            End Try

        End Using

    End Function

    ''' <summary>Retrieve the data specified by the primary key from table "PosTable" into a data row</summary>
    ''' <param name="scConnection">Database connection</param>
    ''' <param name="stTransaction">Transaction object</param>
    ''' <param name="guidPosTableID">Unique identifier</param>
    ''' <returns>Data row containing the requested data</returns>
    Friend Shared Function GetDataRow( _
                            ByVal scConnection As SqlClient.SqlConnection, _
                            ByVal stTransaction As SqlClient.SqlTransaction, _
                            ByVal guidPosTableID As System.Guid _
                            ) As clsDrPosTable

        Using tcTracing As New modPerformance.TraceObject()

            Dim rrReturnRow As clsDrPosTable = Nothing

            Try

                Dim strSQL As String = "SELECT [PosTableID], [Location], [Name], " & _
                            "[Capacity], [Active], [SortOrder] FROM [PosTable] " & _
                            "WHERE [PosTableID] = @PosTableID"

                ' Because the command runs inside stTransaction, a row that the transaction
                ' inserted or changed is found here before it is committed.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scCommand.CommandTimeout = 60   '0=No Limit

                    ' The Guid is bound as a UniqueIdentifier, the same as in the DataSet
                    ' overloads.
                    scCommand.Parameters.AddWithValue("@PosTableID", guidPosTableID)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        Using dtTable As New clsDtPosTable()

                            sdaAdapter.Fill(dtTable)

                            If dtTable.Rows.Count > 0 Then
                                ' Nothing here means no row with this PosTableID is visible on
                                ' this connection and transaction.
                                rrReturnRow = DirectCast(dtTable.Rows(0), clsDrPosTable)
                            End If

                            Return rrReturnRow

                        End Using

                    End Using

                End Using

            Catch eException As Threading.ThreadAbortException

                tcTracing.Exception(eException)
                Throw

            Catch eException As Exception

                tcTracing.Exception(eException)
                Throw New ApplicationException(String.Concat("clsDbPosTable.GetDataRow: Error retrieving data from table ", """PosTable"":", " ", eException.Message), eException)

            End Try

        End Using

    End Function

    ''' <summary>Retrieve all the data from a table into a strongly-typed dataTable</summary>
    ''' <param name="scConnection">Connection</param>
    ''' <param name="stTransaction">Transaction object</param>
    ''' <returns>DataTable containing the requested data</returns>
    Friend Shared Function GetDataTable( _
                        ByVal scConnection As SqlClient.SqlConnection, _
                        ByVal stTransaction As SqlClient.SqlTransaction _
                        ) As clsDtPosTable

        Using tcTracing As New modPerformance.TraceObject()

            Try

                ' There is no WHERE clause, so every row of PosTable is read into memory in a
                ' single Fill.
                Dim strSQL As String = "SELECT [PosTableID], [Location], [Name], " & _
                                "[Capacity], [Active], [SortOrder] " & _
                                "FROM [PosTable]"

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scCommand.CommandTimeout = 60   '0=No Limit

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        ' Unlike the row methods, this table is not in a Using block, because it
                        ' is returned; the caller then owns it.
                        Dim dtTable As New clsDtPosTable()

                        sdaAdapter.Fill(dtTable)

                        ' An empty table, not Nothing, is returned when PosTable has no rows.
                        Return dtTable

                    End Using

                End Using

            Catch eException As Threading.ThreadAbortException

                tcTracing.Exception(eException)
                Throw

            Catch eException As Exception

                tcTracing.Exception(eException)
                ' Both catch paths record the exception on tcTracing before it leaves the method.
                Throw New ApplicationException(String.Concat("clsDbPosTable.GetDataTable: Error retrieving data from table ", """PosTable"":", " ", eException.Message), eException)

            End Try

        End Using

    End Function


    ''' <summary>Retrieve all the data from a table into a strongly-typed dataTable</summary>
    ''' <param name="scConnection">Connection</param>
    ''' <param name="stTransaction">Transaction object</param>
    ''' <returns>DataTable containing the requested data</returns>
    Friend Shared Function GetDataTableSort( _
                        ByVal strOrderBy As String, _
                        ByVal scConnection As SqlClient.SqlConnection, _
                        ByVal stTransaction As SqlClient.SqlTransaction _
                        ) As clsDtPosTable

        Using tcTracing As New modPerformance.TraceObject()

            Try

                ' The same empty-order rule applies: Nothing or "" sorts by (SELECT NULL), which
                ' gives no defined order; otherwise the text follows ORDER BY exactly as given, as
                ' in "[SortOrder], [Name]".
                Dim strSQL As String = "SELECT [PosTableID], [Location], [Name], " & _
                                "[Capacity], [Active], [SortOrder] " & _
                                "FROM [PosTable] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scCommand.CommandTimeout = 60   '0=No Limit

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        Dim dtTable As New clsDtPosTable()

                        sdaAdapter.Fill(dtTable)

                        ' Fill adds rows in the order the server sends them, so the table's row
                        ' order follows strOrderBy.
                        Return dtTable

                    End Using

                End Using

            Catch eException As Threading.ThreadAbortException

                tcTracing.Exception(eException)
                Throw

            Catch eException As Exception

                tcTracing.Exception(eException)
                Throw New ApplicationException(String.Concat("clsDbPosTable.GetDataTable: Error retrieving data from table ", """PosTable"":", " ", eException.Message), eException)

            End Try

        End Using

    End Function

    ''' <summary>Retrieve the data from a table into a strongly-typed dataTable</summary>
    ''' <param name="scConnection">Connection</param>
    ''' <param name="stTransaction">Transaction object</param>
    ''' <param name="aspParams">Parameters</param>
    ''' <returns>DataTable containing the requested data</returns>
    Friend Shared Function GetDataTable( _
                        ByVal scConnection As SqlClient.SqlConnection, _
                        ByVal stTransaction As SqlClient.SqlTransaction, _
                        ByVal ParamArray aspParams() As SqlClient.SqlParameter _
                        ) As clsDtPosTable

        Using tcTracing As New modPerformance.TraceObject()

            Try

                Dim aList As New List(Of String)

                Dim strSQL As String = "SELECT [PosTableID], [Location], [Name], " & _
                                "[Capacity], [Active], [SortOrder] " & _
                                "FROM [PosTable]"

                ' Each parameter name must start with '@' and name a column. For example,
                ' "@Active" becomes "[Active] = @Active", and an empty array returns all rows.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If aList.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(aList.ToArray, " AND ")
                End If

                ' The command runs inside the caller's transaction, so the filter also sees that
                ' transaction's uncommitted rows.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scCommand.CommandTimeout = 60   '0=No Limit
                    ' AddRange takes the caller's parameter objects into this command's
                    ' collection, so they cannot be reused in another call.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        Dim dtTable As New clsDtPosTable()

                        sdaAdapter.Fill(dtTable)

                        ' The caller receives a table holding only the matching rows, which is
                        ' empty when nothing matched.
                        Return dtTable

                    End Using

                End Using

            Catch eException As Threading.ThreadAbortException

                tcTracing.Exception(eException)
                Throw

            Catch eException As Exception

                tcTracing.Exception(eException)
                Throw New ApplicationException(String.Concat("clsDbPosTable.GetDataTable: Error retrieving data from table ", """PosTable"":", " ", eException.Message), eException)

            End Try

        End Using

    End Function

    ''' <summary>Retrieve the data from a table into a strongly-typed dataTable</summary>
    ''' <param name="scConnection">Connection</param>
    ''' <param name="stTransaction">Transaction object</param>
    ''' <param name="aspParams">Parameters</param>
    ''' <returns>DataTable containing the requested data</returns>
    Friend Shared Function GetDataTableSort( _
                        ByVal strOrderBy As String, _
                        ByVal scConnection As SqlClient.SqlConnection, _
                        ByVal stTransaction As SqlClient.SqlTransaction, _
                        ByVal ParamArray aspParams() As SqlClient.SqlParameter _
                        ) As clsDtPosTable

        Using tcTracing As New modPerformance.TraceObject()

            Try

                Dim aList As New List(Of String)

                Dim strSQL As String = "SELECT [PosTableID], [Location], [Name], " & _
                                "[Capacity], [Active], [SortOrder] " & _
                                "FROM [PosTable]"

                ' The conditions are built as in GetDataTable before the sort is added.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                If aList.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(aList.ToArray, " AND ")
                End If

                ' ORDER BY is appended after the WHERE clause, because SQL requires that order.
                ' With @Active = True and strOrderBy "[SortOrder]", the statement ends "FROM
                ' [PosTable] WHERE [Active] = @Active ORDER BY [SortOrder]".
                strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scCommand.CommandTimeout = 60   '0=No Limit
                    ' Only the filter values are parameters; strOrderBy is already part of the
                    ' statement text.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        Dim dtTable As New clsDtPosTable()

                        sdaAdapter.Fill(dtTable)

                        ' Row order in the returned table follows the ORDER BY, or no defined
                        ' order when strOrderBy was empty.
                        Return dtTable

                    End Using

                End Using

            Catch eException As Threading.ThreadAbortException

                tcTracing.Exception(eException)
                Throw

            Catch eException As Exception

                tcTracing.Exception(eException)
                Throw New ApplicationException(String.Concat("clsDbPosTable.GetDataTable: Error retrieving data from table ", """PosTable"":", " ", eException.Message), eException)

            End Try

        End Using

    End Function

    ''' <summary>Retrieve the data from a table into a strongly-typed dataTable</summary>
    ''' <param name="scConnection">Connection</param>
    ''' <param name="stTransaction">Transaction object</param>
    ''' <param name="aspParams">Parameters</param>
    ''' <returns>DataTable containing the requested data</returns>
    Friend Shared Function GetDataTableLike( _
                        ByVal scConnection As SqlClient.SqlConnection, _
                        ByVal stTransaction As SqlClient.SqlTransaction, _
                        ByVal ParamArray aspParams() As SqlClient.SqlParameter _
                        ) As clsDtPosTable

        Using tcTracing As New modPerformance.TraceObject()

            Try

                Dim aList As New List(Of String)

                Dim strSQL As String = "SELECT [PosTableID], [Location], [Name], " & _
                                "[Capacity], [Active], [SortOrder] " & _
                                "FROM [PosTable]"

                ' The name check and the column mapping are the same as in GetDataTable; only
                ' String values change the operator below.
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    If TypeOf spParam.Value Is String Then
                        ' A String value becomes a LIKE pattern, so the caller supplies any % or _
                        ' wildcards. "A%" for @Location keeps every location that starts with "A".
                        aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Values of any other type, including Nothing and DBNull.Value, keep exact
                        ' "=" matching.
                        aList.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If aList.Count > 0 Then
                    ' Mixed conditions join with AND, so a row must satisfy every pattern and
                    ' every equality to appear in the table.
                    strSQL = strSQL & " WHERE " & Join(aList.ToArray, " AND ")
                End If

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    scCommand.CommandTimeout = 60   '0=No Limit
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        Dim dtTable As New clsDtPosTable()

                        sdaAdapter.Fill(dtTable)

                        ' All matching rows are returned in whatever order the server produces,
                        ' since no ORDER BY is added.
                        Return dtTable

                    End Using

                End Using

            Catch eException As Threading.ThreadAbortException

                tcTracing.Exception(eException)
                Throw

            Catch eException As Exception

                tcTracing.Exception(eException)
                ' The ApplicationException carries the GetDataTable label and keeps the original
                ' exception as InnerException.
                Throw New ApplicationException(String.Concat("clsDbPosTable.GetDataTable: Error retrieving data from table ", """PosTable"":", " ", eException.Message), eException)

            End Try

        End Using

    End Function


#End Region

End Class

#End Region

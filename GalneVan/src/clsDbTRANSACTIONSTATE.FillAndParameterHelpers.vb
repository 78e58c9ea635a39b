Partial Public NotInheritable Class clsDbTRANSACTIONSTATE

    ''' <summary>
    ''' Fills the table from the database using the passed connection and transaction.
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to populate.</param>
    ''' <param name="scConnection">Open SqlConnection.</param>
    ''' <param name="stTransaction">SqlTransaction to use or nothing.</param>
    ''' <param name="aspParams">Any parameters to filter the data.</param>
    ''' <remarks></remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        ' tcTraceCall encloses the whole body, so it is disposed on every path, including the
        ' rethrows.
        Using tcTraceCall As New TraceObject()

            ' Each parameter becomes [name] = @name, and the conditions are joined with AND. With
            ' no parameters every row is read. Trim removes '@' from both ends of the name, so
            ' what is left must be an exact column name. The missing-'@' exception thrown inside
            ' this Try is itself wrapped, so callers find it as the InnerException.
            Try

                'strSQL will hold the entire SQL statement.
                Dim strSQL As String
                'aslWhere is a List that holds all filters to use in WHERE statement.
                Dim aslWhere As New List(Of String)
                'spParam is a single parameter object.
                Dim spParam As SqlClient.SqlParameter

                'Set up the basic SELECT statement.
                strSQL = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE]"

                'Go through all params.
                For Each spParam In aspParams
                    'Throw error if parameter is missing leading @.
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    'Add the parameter equality to the WHERE filter.
                    'Example: ParameterName = @ParameterName
                    'Brackets are added to strip out bad characters hopefully.
                    aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                'Add all of the filters to the SQL statment.
                If aslWhere.Count > 0 Then strSQL &= " WHERE " & Microsoft.VisualBasic.Join(aslWhere.ToArray, " AND ")

                ' Five seconds is the whole budget for the query, and a slower query ends in a
                ' SqlException that is wrapped below. If the connection has a pending transaction,
                ' stTransaction must be that transaction or the command will not execute.
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    'Set the command timeout.
                    cmdCommand.CommandTimeout = 5

                    'Add the filters.
                    cmdCommand.Parameters.AddRange(aspParams)
                    ' After AddRange the parameter objects belong to this command's collection.
                    ' ADO.NET allows a SqlParameter in only one collection at a time, so callers
                    ' should pass new parameter objects on each call. Fill adds rows to the
                    ' TRANSACTIONSTATE table of dsDataSet, creating it if absent, and keeps rows
                    ' already there. If the connection is closed, Fill opens it and closes it
                    ' again afterwards.
                    Using daDataAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        'Fill the DataSet.
                        daDataAdapter.Fill(dsDataSet, "TRANSACTIONSTATE")
                    End Using
                End Using

            Catch excException As Threading.ThreadAbortException
                ' The abort is traced but rethrown unchanged, so the general handler below never
                ' turns it into an ApplicationException.
                tcTraceCall.Exception(excException)
                Throw
            Catch excException As Exception
                'Trace exception.
                tcTraceCall.Exception(excException)
                'Throw error.
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.Fill: Error retrieving data from table ""TRANSACTIONSTATE"": " & excException.Message, excException)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fills the table from the database using the passed connection and transaction.
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to populate.</param>
    ''' <param name="strOrderBy">SQL ORDER BY statement.</param>
    ''' <param name="scConnection">Open SqlConnection.</param>
    ''' <param name="stTransaction">SqlTransaction to use or nothing.</param>
    ''' <param name="aspParams">Any parameters to filter the data.</param>
    ''' <remarks></remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        Using tcTraceCall As New TraceObject()

            ' strOrderBy is appended after the WHERE text as written, e.g.
            ' "[fldTransactionStateDescription] DESC". An empty string leaves a bare ORDER BY and
            ' the query fails.
            Try

                'strSQL will hold the entire SQL statement.
                Dim strSQL As String
                'aslWhere is a List that holds all filters to use in WHERE statement.
                Dim aslWhere As New List(Of String)
                'spParam is a single parameter object.
                Dim spParam As SqlClient.SqlParameter

                'Set up the basic SELECT statement.
                strSQL = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE]"

                'Go through all params.
                For Each spParam In aspParams
                    'Throw error if parameter is missing leading @.
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    'Add the parameter equality to the WHERE filter.
                    'Example: ParameterName = @ParameterName
                    'Brackets are added to strip out bad characters hopefully.
                    aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                'Add all of the filters to the SQL statment.
                If aslWhere.Count > 0 Then strSQL &= " WHERE " & Microsoft.VisualBasic.Join(aslWhere.ToArray, " AND ")

                'Add the ORDER BY statement.
                strSQL &= " ORDER BY " & strOrderBy

                ' The same timeout and transaction rules apply as in Fill, and the ORDER BY text
                ' is part of the command sent.
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    'Set the command timeout.
                    cmdCommand.CommandTimeout = 5

                    'Add the filters.
                    cmdCommand.Parameters.AddRange(aspParams)
                    ' As in Fill, rows are added to any already in the TRANSACTIONSTATE table, and
                    ' the ORDER BY sets only the order in which they arrive.
                    Using daDataAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        'Fill the DataSet.
                        daDataAdapter.Fill(dsDataSet, "TRANSACTIONSTATE")
                    End Using
                End Using

            Catch excException As Threading.ThreadAbortException
                tcTraceCall.Exception(excException)
                Throw
            Catch excException As Exception
                'Trace exception.
                tcTraceCall.Exception(excException)
                'Throw error.
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.Fill: Error retrieving data from table ""TRANSACTIONSTATE"": " & excException.Message, excException)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fills the table from the database using the passed connection and transaction.
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to populate.</param>
    ''' <param name="scConnection">Open SqlConnection.</param>
    ''' <param name="stTransaction">SqlTransaction to use or nothing.</param>
    ''' <param name="aspParams">Any parameters to filter the data.</param>
    ''' <remarks></remarks>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        Using tcTraceCall As New TraceObject()

            ' Only String values switch to LIKE. Long and Boolean values, and Nothing, still use
            ' equality. A value from ParamfldTransactionStateDescription gets no wildcards added,
            ' so it matches the text as given. LikeParamfldTransactionStateDescription wraps it
            ' instead, e.g. "50% off" becomes "%50[%] off%", which matches any description
            ' containing that text.
            Try

                'strSQL will hold the entire SQL statement.
                Dim strSQL As String
                'aslWhere is a List that holds all filters to use in WHERE statement.
                Dim aslWhere As New List(Of String)
                'spParam is a single parameter object.
                Dim spParam As SqlClient.SqlParameter

                'Set up the basic SELECT statement.
                strSQL = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE]"

                'Go through all params.
                For Each spParam In aspParams
                    'Throw error if parameter is missing leading @.
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    'Will we be using a LIKE filter?
                    If TypeOf (spParam.Value) Is String Then
                        'When filtering Strings we want to use SQL LIKE which allows Wildcards
                        'to do partial string matching in SQL.
                        aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        'Add the parameter equality to the WHERE filter.
                        'Example: ParameterName = @ParameterName
                        'Brackets are added to strip out bad characters hopefully.
                        aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                'Add all of the filters to the SQL statment.
                If aslWhere.Count > 0 Then strSQL &= " WHERE " & Microsoft.VisualBasic.Join(aslWhere.ToArray, " AND ")

                ' The LIKE and equality conditions share one command. The parameters keep their
                ' names, so each @name in the text finds its value.
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    'Set the command timeout.
                    cmdCommand.CommandTimeout = 5

                    'Add the filters.
                    cmdCommand.Parameters.AddRange(aspParams)
                    Using daDataAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        'Fill the DataSet.
                        daDataAdapter.Fill(dsDataSet, "TRANSACTIONSTATE")
                    End Using
                End Using

            Catch excException As Threading.ThreadAbortException
                tcTraceCall.Exception(excException)
                Throw
            Catch excException As Exception
                'Trace exception.
                tcTraceCall.Exception(excException)
                'Throw error.
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.Fill: Error retrieving data from table ""TRANSACTIONSTATE"": " & excException.Message, excException)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fills the table from the database using the passed connection and transaction.
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to populate.</param>
    ''' <param name="strOrderBy">SQL ORDER BY statement.</param>
    ''' <param name="scConnection">Open SqlConnection.</param>
    ''' <param name="stTransaction">SqlTransaction to use or nothing.</param>
    ''' <param name="aspParams">Any parameters to filter the data.</param>
    ''' <remarks></remarks>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        Using tcTraceCall As New TraceObject()

            ' Combines the LIKE rules of FillLike with the ORDER BY handling of FillSort. The
            ' ORDER BY must come after the WHERE text, so the two appends keep this order.
            Try

                'strSQL will hold the entire SQL statement.
                Dim strSQL As String
                'aslWhere is a List that holds all filters to use in WHERE statement.
                Dim aslWhere As New List(Of String)
                'spParam is a single parameter object.
                Dim spParam As SqlClient.SqlParameter

                'Set up the basic SELECT statement.
                strSQL = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE]"

                'Go through all params.
                For Each spParam In aspParams
                    'Throw error if parameter is missing leading @.
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    'Will we be using a LIKE filter?
                    If TypeOf (spParam.Value) Is String Then
                        'When filtering Strings we want to use SQL LIKE which allows Wildcards
                        'to do partial string matching in SQL.
                        aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        'Add the parameter equality to the WHERE filter.
                        'Example: ParameterName = @ParameterName
                        'Brackets are added to strip out bad characters hopefully.
                        aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                'Add all of the filters to the SQL statment.
                If aslWhere.Count > 0 Then strSQL &= " WHERE " & Microsoft.VisualBasic.Join(aslWhere.ToArray, " AND ")

                'Add the ORDER BY statement.
                strSQL &= " ORDER BY " & strOrderBy

                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    'Set the command timeout.
                    cmdCommand.CommandTimeout = 5

                    'Add the filters.
                    cmdCommand.Parameters.AddRange(aspParams)
                    ' Rows arrive in the ORDER BY order but are added to any rows already in the
                    ' table.
                    Using daDataAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        'Fill the DataSet.
                        daDataAdapter.Fill(dsDataSet, "TRANSACTIONSTATE")
                    End Using
                End Using

            Catch excException As Threading.ThreadAbortException
                tcTraceCall.Exception(excException)
                Throw
            Catch excException As Exception
                'Trace exception.
                tcTraceCall.Exception(excException)
                'Throw error.
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.Fill: Error retrieving data from table ""TRANSACTIONSTATE"": " & excException.Message, excException)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Gets data from the database into the table using the passed connection and transaction.
    ''' </summary>
    ''' <param name="dsDataSet">DataSet to fill.</param>
    ''' <param name="scConnection">Open SqlConnection.</param>
    ''' <param name="stTransaction">SqlTransaction to use or nothing.</param>
    ''' <param name="lngfldTransactionStateID">Value to filter on.</param>
    ''' <remarks></remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldTransactionStateID As Long)

        ' Reads only rows with this id. An id with no row adds nothing and raises no error.
        Using tcTraceCall As New TraceObject()

            Try

                'strSQL will hold the entire SQL statement.
                Dim strSQL As String

                'Set up the basic SELECT statement.
                strSQL = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TRANSACTIONSTATE] WHERE [fldTransactionStateID] = @fldTransactionStateID"

                ' AddWithValue infers BigInt from the Long, the same type that
                ' ParamfldTransactionStateID sets.
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    'Set the command timeout.
                    cmdCommand.CommandTimeout = 5

                    'Lastly add the value parameter.
                    cmdCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)

                    Using daDataAdapter As New SqlClient.SqlDataAdapter(cmdCommand)
                        'Fill the passed DataSet.
                        daDataAdapter.Fill(dsDataSet, "TRANSACTIONSTATE")
                    End Using
                End Using

            Catch excException As Threading.ThreadAbortException
                tcTraceCall.Exception(excException)
                Throw
            Catch excException As Exception
                'Trace exception.
                tcTraceCall.Exception(excException)
                'Throw error.
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.Fill: Error retrieving data from table ""TRANSACTIONSTATE"": " & excException.Message, excException)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Deletes data from database using the passed parameters.
    ''' </summary>
    ''' <param name="lngfldTransactionStateID">Value used to delete data.</param>
    ''' <remarks></remarks>
    Friend Shared Sub [Delete](ByVal lngfldTransactionStateID As Long)

        ' The affected row count is discarded, so deleting an id that does not exist succeeds
        ' silently.
        Using tcTraceCall As New TraceObject()

            Try

                'strSQL will hold the entire SQL statement.
                Dim strSQL As String

                'Set up the basic DELETE statement.
                strSQL = "DELETE FROM [TRANSACTIONSTATE] WHERE [fldTransactionStateID] = @fldTransactionStateID"

                ' This overload opens its own connection from g_strConnectionString. The delete
                ' therefore runs outside any transaction the caller holds and takes effect at
                ' once.
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    'Open a SqlConnection.
                    scConnection.Open()

                    Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        'Set the command timeout.
                        cmdCommand.CommandTimeout = 5

                        'Add the parameter.
                        cmdCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)

                        'Delete data from table.
                        cmdCommand.ExecuteNonQuery()
                    End Using
                    ' If ExecuteNonQuery throws, the Using block still closes the connection.
                    scConnection.Close()
                End Using

            Catch excException As Threading.ThreadAbortException
                tcTraceCall.Exception(excException)
                Throw
            Catch excException As Exception
                'Trace exception.
                tcTraceCall.Exception(excException)
                'Throw error.
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.Delete: Error deleting data from table ""TRANSACTIONSTATE"": " & excException.Message, excException)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Deletes data from database using the passed parameters.
    ''' </summary>
    ''' <param name="aspParams">Data array to filter data.</param>
    ''' <remarks></remarks>
    Friend Shared Sub [Delete](ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        ' A call to Delete() with no arguments binds to this overload and reaches the unfiltered
        ' DELETE. A call with a single Long binds to the id overload instead.
        Using tcTraceCall As New TraceObject()

            Try

                'strSQL will hold the entire SQL statement.
                Dim strSQL As String
                'aslWhere is a List that holds all filters to use in WHERE statement.
                Dim aslWhere As New List(Of String)
                'spParam is a single parameter object.
                Dim spParam As SqlClient.SqlParameter

                'Set up the basic DELETE statement.
                strSQL = "DELETE FROM [TRANSACTIONSTATE]"

                ' The connection is opened before the parameter names are checked. A name without
                ' '@' still opens and closes a connection before the error is raised.
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    'Open a SqlConnection.
                    scConnection.Open()

                    'Go through all params.
                    For Each spParam In aspParams
                        'Throw error if parameter is missing leading @.
                        If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        'Add the parameter equality to the WHERE filter.
                        'Example: ParameterName = @ParameterName
                        'Brackets are added to strip out bad characters hopefully.
                        aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    Next

                    'Add all of the filters to the SQL statment.
                    If aslWhere.Count > 0 Then strSQL &= " WHERE " & Microsoft.VisualBasic.Join(aslWhere.ToArray, " AND ")

                    ' With no parameters there is no WHERE clause, so every row in
                    ' TRANSACTIONSTATE is deleted. Each parameter adds an AND condition and
                    ' narrows the delete.
                    Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        'Set the command timeout.
                        cmdCommand.CommandTimeout = 5
                        'Add the parameter.
                        cmdCommand.Parameters.AddRange(aspParams)

                        'Delete data from table.
                        cmdCommand.ExecuteNonQuery()
                    End Using
                    ' Close returns the connection before the Using block disposes it. On an error
                    ' the Using block alone closes it.
                    scConnection.Close()
                End Using

            Catch excException As Threading.ThreadAbortException
                tcTraceCall.Exception(excException)
                Throw
            Catch excException As Exception
                'Trace exception.
                tcTraceCall.Exception(excException)
                'Throw error.
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.Delete: Error deleting data from table ""TRANSACTIONSTATE"": " & excException.Message, excException)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Deletes data from database using the passed parameters.
    ''' </summary>
    ''' <param name="scConnection">Open SqlConnection.</param>
    ''' <param name="lngfldTransactionStateID">Value used to delete data.</param>
    ''' <remarks></remarks>
    Friend Shared Sub [Delete](ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldTransactionStateID As Long)

        ' The caller supplies and keeps the connection, which must already be open because
        ' ExecuteNonQuery does not open it.
        Using tcTraceCall As New TraceObject()

            Try

                'strSQL will hold the entire SQL statement.
                Dim strSQL As String

                'Set up the basic DELETE statement.
                strSQL = "DELETE FROM [TRANSACTIONSTATE] WHERE [fldTransactionStateID] = @fldTransactionStateID"

                ' No transaction is set, so this fails if the connection has a pending local
                ' transaction; the overload taking stTransaction covers that case. The caller owns
                ' the connection, and it is left open here.
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    'Set the command timeout.
                    cmdCommand.CommandTimeout = 5

                    'Add the parameter.
                    cmdCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)

                    'Delete data from table.
                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch excException As Threading.ThreadAbortException
                tcTraceCall.Exception(excException)
                Throw
            Catch excException As Exception
                'Trace exception.
                tcTraceCall.Exception(excException)
                'Throw error.
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.Delete: Error deleting data from table ""TRANSACTIONSTATE"": " & excException.Message, excException)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Deletes data from database using the passed parameters.
    ''' </summary>
    ''' <param name="scConnection">Open SqlConnection.</param>
    ''' <param name="aspParams">Filter data.</param>
    ''' <remarks></remarks>
    Friend Shared Sub [Delete](ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        ' The caller owns the open connection. Without a transaction this fails if one is pending
        ' on that connection.
        Using tcTraceCall As New TraceObject()

            Try

                'strSQL will hold the entire SQL statement.
                Dim strSQL As String
                'aslWhere is a List that holds all filters to use in WHERE statement.
                Dim aslWhere As New List(Of String)
                'spParam is a single parameter object.
                Dim spParam As SqlClient.SqlParameter

                'Set up the basic DELETE statement.
                strSQL = "DELETE FROM [TRANSACTIONSTATE]"

                'Go through all params.
                For Each spParam In aspParams
                    'Throw error if parameter is missing leading @.
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    'Add the parameter equality to the WHERE filter.
                    'Example: ParameterName = @ParameterName
                    'Brackets are added to strip out bad characters hopefully.
                    aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                'Add all of the filters to the SQL statment.
                If aslWhere.Count > 0 Then strSQL &= " WHERE " & Microsoft.VisualBasic.Join(aslWhere.ToArray, " AND ")

                ' As with the other filtered deletes, an empty parameter list deletes every row.
                ' Each parameter must be named after a column, with a leading '@'.
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    'Set the command timeout.
                    cmdCommand.CommandTimeout = 5
                    'Add the parameter.
                    cmdCommand.Parameters.AddRange(aspParams)

                    'Delete data from table.
                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch excException As Threading.ThreadAbortException
                tcTraceCall.Exception(excException)
                Throw
            Catch excException As Exception
                'Trace exception.
                tcTraceCall.Exception(excException)
                'Throw error.
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.Delete: Error deleting data from table ""TRANSACTIONSTATE"": " & excException.Message, excException)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Deletes data from database using the passed array of parameters.
    ''' </summary>
    ''' <param name="scConnection">Open SqlConnection.</param>
    ''' <param name="stTransaction">Sql Transaction.</param>
    ''' <param name="lngfldTransactionStateID">Value used to delete data.</param>
    ''' <remarks></remarks>
    Friend Shared Sub [Delete](ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldTransactionStateID As Long)

        Using tcTraceCall As New TraceObject()

            Try

                'strSQL will hold the entire SQL statement.
                Dim strSQL As String

                'Set up the basic DELETE statement.
                strSQL = "DELETE FROM [TRANSACTIONSTATE] WHERE [fldTransactionStateID] = @fldTransactionStateID"

                ' The delete commits or rolls back with stTransaction. Nothing is committed here,
                ' and the connection stays open for the caller.
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    'Set the command timeout.
                    cmdCommand.CommandTimeout = 5

                    'Add the parameter.
                    cmdCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)

                    'Delete data from table.
                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch excException As Threading.ThreadAbortException
                tcTraceCall.Exception(excException)
                Throw
            Catch excException As Exception
                'Trace exception.
                tcTraceCall.Exception(excException)
                'Throw error.
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.Delete: Error deleting data from table ""TRANSACTIONSTATE"": " & excException.Message, excException)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Deletes data from database using the passed array of parameters.
    ''' </summary>
    ''' <param name="scConnection">Open SqlConnection.</param>
    ''' <param name="stTransaction">Sql Transaction.</param>
    ''' <param name="aspParams">Data array to filter data.</param>
    ''' <remarks></remarks>
    Friend Shared Sub [Delete](ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter)

        ' The caller owns both the connection and stTransaction, and neither is closed, committed
        ' or rolled back here.
        Using tcTraceCall As New TraceObject()

            Try

                'strSQL will hold the entire SQL statement.
                Dim strSQL As String
                'aslWhere is a List that holds all filters to use in WHERE statement.
                Dim aslWhere As New List(Of String)
                'spParam is a single parameter object.
                Dim spParam As SqlClient.SqlParameter

                'Set up the basic DELETE statement.
                strSQL = "DELETE FROM [TRANSACTIONSTATE]"

                'Go through all params.
                For Each spParam In aspParams
                    'Throw error if parameter is missing leading @.
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    'Add the parameter equality to the WHERE filter.
                    'Example: ParameterName = @ParameterName
                    'Brackets are added to strip out bad characters hopefully.
                    aslWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                'Add all of the filters to the SQL statment.
                If aslWhere.Count > 0 Then strSQL &= " WHERE " & Microsoft.VisualBasic.Join(aslWhere.ToArray, " AND ")

                ' An empty parameter list deletes every row, but inside stTransaction. A rollback
                ' by the caller still undoes it.
                Using cmdCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    'Set the command timeout.
                    cmdCommand.CommandTimeout = 5

                    'Add the parameter.
                    cmdCommand.Parameters.AddRange(aspParams)

                    'Delete data from table.
                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch excException As Threading.ThreadAbortException
                tcTraceCall.Exception(excException)
                Throw
            Catch excException As Exception
                'Trace exception.
                tcTraceCall.Exception(excException)
                'Throw error.
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.Delete: Error deleting data from table ""TRANSACTIONSTATE"": " & excException.Message, excException)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Looks up a clsDrTRANSACTIONSTATE from a clsDtTRANSACTIONSTATE
    ''' that matches the parameters which represent the primary keys for this table.
    ''' </summary>
    ''' <param name="[dtTable]">clsDtTRANSACTIONSTATE to use to find row.</param>
    ''' <param name="[aspParams]">Parameters which represent unique columns in this table.</param>
    ''' <returns>clsDrTRANSACTIONSTATE object if found, Nothing if nothing found.</returns>
    ''' <remarks></remarks>
    Friend Shared Function LookupDataRowFromTable(ByVal [dtTable] As clsDtTRANSACTIONSTATE, ByVal ParamArray [aspParams]() As SqlClient.SqlParameter) As clsDrTRANSACTIONSTATE

        ' Searches rows already held in dtTable and reads nothing from the database. With no
        ' parameters the expression is empty, Select returns every row, and the first of them is
        ' returned.
        Using traceObject As New TraceObject()

            'aslWhere will hold the portions of the SQL expression.
            Dim [aslWhere] As New List(Of String)
            'spParam will hold one indivudal parameter.
            Dim [spParam] As SqlClient.SqlParameter

            ' The expression is for DataTable.Select, not SQL, so values are written into it as
            ' literals. Names lose only their first character, so "@fldTransactionStateID" matches
            ' the column fldTransactionStateID. The String test must stay ahead of IsNumeric,
            ' because IsNumeric accepts numeric text such as "12" and that value would then be
            ' written without quotes. Apostrophes are doubled, so O'Brien becomes 'O''Brien'.
            ' Numbers use the invariant culture, so 2.5 is written as 2.5 and not 2,5 on a
            ' comma-decimal machine.
            Try

                'Cycle through filters.
                For Each [spParam] In [aspParams]

                    'Throw an error if the parameter is missing the leading @.
                    If [spParam].ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & [spParam].ParameterName)

                    'Add the potentially escaped, potentially apostrophed value.
                    If TypeOf ([spParam].Value) Is String Then
                        'Add the strings value in apostrophes.
                        [aslWhere].Add([spParam].ParameterName.Substring(1) & " = '" & CStr([spParam].Value).Replace("'", "''") & "'")
                    ElseIf TypeOf ([spParam].Value) Is Boolean Then
                        'Add the boolean value.
                        [aslWhere].Add([spParam].ParameterName.Substring(1) & " = " & CStr(CBool([spParam].Value)))
                    ElseIf TypeOf ([spParam].Value) Is DateTime Then
                        'Add the date value in invariant format.
                        [aslWhere].Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, [spParam].ParameterName.Substring(1) & " = {0}", [spParam].Value))
                    ElseIf IsNumeric([spParam].Value) Then
                        'Add the numeric value with decimal points.
                        [aslWhere].Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, [spParam].ParameterName.Substring(1) & " = {0}", [spParam].Value))
                    ElseIf TypeOf ([spParam].Value) Is Guid Then
                        'Add the guid value in apostrohpes.
                        [aslWhere].Add([spParam].ParameterName.Substring(1) & " = '" & [spParam].Value.ToString & "'")
                    Else
                        'Data type not supported.
                        Throw New ApplicationException("Cannot select by data type '" & [spParam].Value.GetType.ToString & "' on field [" & [spParam].ParameterName.Substring(1) & "]")
                    End If

                Next

                'Perform the search.
                Dim [adrResults] As clsDrTRANSACTIONSTATE() = [dtTable].Select(String.Join(" AND ", [aslWhere].ToArray))

                'Return the single data row.
                If [adrResults] Is Nothing OrElse [adrResults].Length = 0 Then
                    'Nothing found so return nothing.
                    Return Nothing
                Else
                    'Return the first found object.
                    Return [adrResults](0)
                End If

            Catch excException As Threading.ThreadAbortException
                ' ThreadAbortException is rethrown as is and not traced, unlike in the Fill and
                ' Delete methods. Callers see the abort, not an ApplicationException.
                Throw
            Catch excException As Exception
                'Catch all other exceptions, trace and throw a new exception.
                traceObject.Exception(excException)
                ' Every other failure, including the unsupported-type and missing-'@' errors
                ' thrown above, reaches the caller as an ApplicationException with the original as
                ' InnerException.
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.LookupDataRowFromTable: Error filtering data in table ""TRANSACTIONSTATE"": " & excException.Message, excException)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Looks up all data from table that matches parameters.
    ''' </summary>
    ''' <param name="[dtTable]">clsDtTRANSACTIONSTATE to filter.</param>
    ''' <param name="[aspParams]">Filters to apply to the DataTable rows in memory.</param>
    ''' <returns>DataTable with filtered data or raises ApplicationException on error.</returns>
    ''' <remarks></remarks>
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDtTRANSACTIONSTATE, ByVal ParamArray [aspParams]() As SqlClient.SqlParameter) As clsDtTRANSACTIONSTATE

        ' Returns a new table holding copies of the matching rows, so edits to it do not reach
        ' dtTable. When nothing matches, the result is an empty table, never Nothing.
        Using traceObject As New TraceObject()

            'aslWhere will hold the portions of the SQL expression.
            Dim aslWhere As New List(Of String)
            'spParam will hold one indivudal parameter.
            Dim spParam As SqlClient.SqlParameter
            'adrResults will hold the resulting proxies.
            Dim adrResults As clsDrTRANSACTIONSTATE()
            'drCurrent will be used to cycle through the records in adrResults.
            Dim drCurrent As clsDrTRANSACTIONSTATE
            'dtNewDataTable will hold the new datatable with filtered results.
            Dim dtNewDataTable As clsDtTRANSACTIONSTATE

            ' The filter expression is built exactly as in LookupDataRowFromTable. A value of
            ' Nothing matches no branch and fails in the Else, and that failure is wrapped like
            ' any other error.
            Try
                'Create a new temporary DataTable with exact same format.
                dtNewDataTable = New clsDtTRANSACTIONSTATE()

                'Cycle through filters.
                For Each spParam In aspParams

                    'Throw an error if the parameter is missing the leading @.
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    'Add the potentially escaped, potentially apostrophed value.
                    If TypeOf (spParam.Value) Is String Then
                        'Add the strings value in apostrophes.
                        aslWhere.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf (spParam.Value) Is Boolean Then
                        'Add the boolean value.
                        aslWhere.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
                    ElseIf TypeOf (spParam.Value) Is DateTime Then
                        'Add the date value in invariant format.
                        aslWhere.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        'Add the numeric value with decimal points.
                        aslWhere.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf (spParam.Value) Is Guid Then
                        'Add the guid value in apostrohpes.
                        aslWhere.Add(spParam.ParameterName.Substring(1) & " = '" & spParam.Value.ToString & "'")
                    Else
                        'Data type not supported.
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                'Preform the filter.
                adrResults = dtTable.Select(String.Join(" AND ", aslWhere.ToArray))

                'Add all found rows to the new DataTable.
                If adrResults IsNot Nothing Then

                    For Each drCurrent In adrResults

                        ' ImportRow copies the values and the RowState, so a row that is Added or
                        ' Modified in dtTable keeps that state in the copy.
                        dtNewDataTable.ImportRow(drCurrent)

                    Next

                End If

            Catch excException As Threading.ThreadAbortException
                ' As in LookupDataRowFromTable, the abort is passed on unwrapped and untraced.
                Throw
            Catch excException As Exception
                'Catch all other exceptions, trace and throw a new exception.
                traceObject.Exception(excException)
                ' Because every failure leaves by a throw, the Return below is reached only after
                ' a successful filter.
                Throw New ApplicationException("clsDbTRANSACTIONSTATE.LookupDataTableFromTable: Error filtering data in table ""TRANSACTIONSTATE"": " & excException.Message, excException)
            End Try

            'Return the new DataTable.
            Return dtNewDataTable

        End Using

    End Function

    ''' <summary>
    ''' Creates a new SqlParameter for the fldTransactionStateID field.
    ''' </summary>
    ''' <param name="[lngfldTransactionStateID]">Value to assign to parameter.</param>
    ''' <returns>SqlParameter ready to use with queries.</returns>
    ''' <remarks></remarks>
    Friend Shared Function ParamfldTransactionStateID(ByVal [lngfldTransactionStateID] As Long) As SqlClient.SqlParameter

        'Create a new parameter.
        Return New SqlClient.SqlParameter With {.ParameterName = "@fldTransactionStateID", .SqlDbType = SqlDbType.BigInt, .Value = [lngfldTransactionStateID]}

    End Function

    ''' <summary>
    ''' Creates a new SqlParameter for the fldTransactionStateDescription field.
    ''' </summary>
    ''' <param name="[strfldTransactionStateDescription]">Value to assign to parameter.</param>
    ''' <returns>SqlParameter ready to use with queries.</returns>
    ''' <remarks></remarks>
    Friend Shared Function ParamfldTransactionStateDescription(ByVal [strfldTransactionStateDescription] As String) As SqlClient.SqlParameter

        'Create a new parameter.
        Return New SqlClient.SqlParameter With {.ParameterName = "@fldTransactionStateDescription", .SqlDbType = SqlDbType.VarChar, .Value = [strfldTransactionStateDescription]}

    End Function

    ''' <summary>
    ''' Creates a new SqlParameter for the fldTransactionStateDescription field.
    ''' </summary>
    ''' <param name="[strfldTransactionStateDescription]">Value to assign to parameter, will be appended and prepended with % sign.</param>
    ''' <returns>SqlParameter ready to use with queries.</returns>
    ''' <remarks></remarks>
    Friend Shared Function LikeParamfldTransactionStateDescription(ByVal [strfldTransactionStateDescription] As String) As SqlClient.SqlParameter

        'Create a new parameter.
        Return New SqlClient.SqlParameter With {.ParameterName = "@fldTransactionStateDescription", .SqlDbType = SqlDbType.VarChar, .Value = "%" & [strfldTransactionStateDescription].Replace("%", "[%]") & "%"}

    End Function

    ''' <summary>
    ''' Creates a new SqlParameter for the fldTransactionStateActive field.
    ''' </summary>
    ''' <param name="[blnfldTransactionStateActive]">Value to assign to parameter.</param>
    ''' <returns>SqlParameter ready to use with queries.</returns>
    ''' <remarks></remarks>
    Friend Shared Function ParamfldTransactionStateActive(ByVal [blnfldTransactionStateActive] As Boolean) As SqlClient.SqlParameter

        'Create a new parameter.
        Return New SqlClient.SqlParameter With {.ParameterName = "@fldTransactionStateActive", .SqlDbType = SqlDbType.Bit, .Value = [blnfldTransactionStateActive]}

    End Function

End Class

' Reads rows of the TransactionState table through Shared functions. Each function opens its own
' SqlConnection from g_strConnectionString, runs one SELECT over the same three columns, and
' returns either the typed table clsDtTransactionState or the typed set clsDsTransactionState.
' Filters come in one of two forms: a single Long bound to @fldTransactionStateID, or a ParamArray
' of SqlParameters whose names double as column names. The Like variants turn String values into
' LIKE tests and all other values into equality, while the remaining ParamArray overloads use
' equality for every value. The Sort variants append an ORDER BY built from caller text. These
' functions keep no state of their own, and each one handles errors the same way: a thread abort
' is logged and rethrown unchanged, and any other failure is logged and wrapped in an
' ApplicationException.
Imports System.Data.SqlClient
Imports System.Threading

Partial Public NotInheritable Class clsDbTransactionState

#Region " Select methods "

    ''' <summary>
    ''' Gets a data table containing records from the TransactionState table using LIKE.
    ''' </summary>
    ''' <remarks>String parameters are compared with LIKE, others with equality.
    ''' Multiple parameters are treated as AND conditions.</remarks>
    ''' <param name="aspParams">Values to select on. Each parameter name must be in the form @ColumnName.</param>
    ''' <returns>DataTable containing selected records.</returns>
    Friend Shared Function GetDataTableLike(ParamArray aspParams() As SqlClient.SqlParameter) As clsDtTransactionState
        ' Every exception caught below is passed to ptTrace.Exception before it leaves the
        ' function. The Using block disposes ptTrace on every exit, including the Return from
        ' inside the nested Using blocks.
        Using ptTrace As New TraceObject()
            Try

                ' lstParams collects one condition per parameter, and the conditions are later
                ' joined with AND, so a row is returned only when all of them hold.
                Dim lstParams As New List(Of String)
                ' The column list is fixed, so the typed table receives the same three columns
                ' whatever filters are passed.
                Dim strQuery As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState]"
                'Build the where clause
                For Each asp As SqlClient.SqlParameter In aspParams
                    ' The parameter name is also used as the column name in the WHERE text. A name
                    ' without the leading @ is therefore rejected before any SQL is built or any
                    ' connection is opened, and the general handler below wraps this throw like
                    ' any other failure.
                    If Not asp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asp.ParameterName)
                    End If
                    ' The choice depends on the .NET type of Value, not on the column type. A
                    ' String gets LIKE, so any wildcards must be in the value itself: Value
                    ' "Pend%" matches descriptions beginning with Pend. A Nothing or DBNull value
                    ' is not a String and falls to the equality branch.
                    If TypeOf asp.Value Is String Then
                        ' Trim strips @ from both ends, so @fldTransactionStateDescription yields
                        ' [fldTransactionStateDescription] LIKE @fldTransactionStateDescription.
                        ' The value itself travels as the bound parameter and never appears in the
                        ' SQL text.
                        lstParams.Add("[" & asp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & asp.ParameterName)
                    Else
                        ' Non-string values, such as a Boolean for fldTransactionStateActive or a
                        ' Long for fldTransactionStateID, get plain equality, for example
                        ' [fldTransactionStateActive] = @fldTransactionStateActive.
                        lstParams.Add("[" & asp.ParameterName.Trim(New Char() {"@"c}) & "] = " & asp.ParameterName)
                    End If
                Next
                ' With no parameters no WHERE is added and every row is returned. With
                ' @fldTransactionStateDescription and @fldTransactionStateActive the clause
                ' becomes WHERE [fldTransactionStateDescription] LIKE
                ' @fldTransactionStateDescription AND [fldTransactionStateActive] =
                ' @fldTransactionStateActive.
                If lstParams.Count > 0 Then
                    strQuery += " WHERE " & Join(lstParams.ToArray, " AND ")
                End If
                'Execute the query
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' The connection is opened explicitly, so Fill uses it as it is rather than
                    ' opening and closing it itself. Disposal at the end of the Using block closes
                    ' it, including on the early Return.
                    sqlConnection.Open()
                    'Prepare command and adapter objects
                    Using sqlCommand As New SqlClient.SqlCommand(strQuery, sqlConnection)
                        ' CommandTimeout is measured in seconds. A query that runs longer than 60
                        ' seconds raises a SqlException, which the general handler below wraps.
                        sqlCommand.CommandTimeout = 60
                        ' The names in aspParams are the same strings written into strQuery above,
                        ' so each placeholder in the WHERE text has a matching bound parameter.
                        sqlCommand.Parameters.AddRange(aspParams)
                        Using adpt As New SqlClient.SqlDataAdapter(sqlCommand)
                            'Load the table
                            Dim dt As New clsDtTransactionState
                            ' Fill loads every returned row into the typed table. When no row
                            ' matches, the table comes back empty rather than Nothing.
                            adpt.Fill(dt)
                            ' Returning from inside the Using blocks still disposes the adapter,
                            ' command and connection in turn before the caller receives dt.
                            Return dt
                        End Using
                    End Using
                    sqlConnection.Close()
                End Using

            Catch threadEx As ThreadAbortException
                ' ThreadAbortException is handled ahead of the general catch so that it is logged
                ' and rethrown as it is instead of being wrapped in an ApplicationException. Throw
                ' without an argument keeps the original stack trace.
                ptTrace.Exception(threadEx)
                Throw
            Catch ex As System.Exception
                ' Any other failure is logged and then rethrown as an ApplicationException that
                ' names the table, appends the original message and keeps ex as InnerException.
                ' This covers the missing-@ check above, a failed Open, and a SQL error caused by
                ' a parameter naming a column that does not exist.
                ptTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.GetDataTable: Error retrieving data from table ""TransactionState""" & ": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a data table containing records from the TransactionState table using LIKE with sorting.
    ''' </summary>
    ''' <remarks>String parameters are compared with LIKE, others with equality.
    ''' Multiple parameters are treated as AND conditions.</remarks>
    ''' <param name="strOrderBy">Sort criteria (i.e. OrderBy clause).</param>
    '''<param name="aspParams">Values to select on. Each parameter name must be in the form @ColumnName.</param>
    ''' <returns>DataTable containing selected records.</returns>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ParamArray aspParams() As SqlClient.SqlParameter) As clsDtTransactionState
        ' Builds the same WHERE clause as GetDataTableLike, with the same @ rule and the same
        ' String/LIKE split, and then appends a sort.
        Using ptTrace As New TraceObject()
            Try

                Dim lstParams As New List(Of String)
                Dim strQuery As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState]"
                'Build the where clause
                For Each asp As SqlClient.SqlParameter In aspParams
                    If Not asp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asp.ParameterName)
                    End If
                    ' String values get LIKE and all others get equality, exactly as in
                    ' GetDataTableLike. The sort is added only after this clause is complete.
                    If TypeOf asp.Value Is String Then
                        lstParams.Add("[" & asp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & asp.ParameterName)
                    Else
                        lstParams.Add("[" & asp.ParameterName.Trim(New Char() {"@"c}) & "] = " & asp.ParameterName)
                    End If
                Next
                If lstParams.Count > 0 Then
                    strQuery += " WHERE " & Join(lstParams.ToArray, " AND ")
                End If
                ' ORDER BY must follow WHERE, so it is appended last. strOrderBy goes into the SQL
                ' text as given and must be a valid sort list such as
                ' "[fldTransactionStateDescription] DESC".
                strQuery = strQuery & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Execute the query
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnection.Open()
                    'Prepare command and adapter objects
                    Using sqlCommand As New SqlClient.SqlCommand(strQuery, sqlConnection)
                        sqlCommand.CommandTimeout = 60
                        ' Only the filter values are bound here, because strOrderBy has no
                        ' parameter of its own.
                        sqlCommand.Parameters.AddRange(aspParams)
                        Using adpt As New SqlClient.SqlDataAdapter(sqlCommand)
                            'Load the table
                            Dim dt As New clsDtTransactionState
                            ' Fill adds rows to dt in the order they are read, so the table keeps
                            ' the ORDER BY sequence.
                            adpt.Fill(dt)
                            Return dt
                        End Using
                    End Using
                    sqlConnection.Close()
                End Using

            Catch threadEx As ThreadAbortException
                ptTrace.Exception(threadEx)
                Throw
            Catch ex As System.Exception
                ptTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.GetDataTable: Error retrieving data from table ""TransactionState""" & ": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a data table containing records from the TransactionState table. 
    ''' </summary>
    Friend Shared Function GetDataTable( _
        ByVal lngfldTransactionStateID As Long) As clsDtTransactionState

        ' Looks up rows by one ID. Unlike the ParamArray overloads, there is no name check and no
        ' WHERE building, because the single condition is fixed in the query text.
        Using ptTrace As New TraceObject()
            Try

                Dim strQuery As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState] WHERE [fldTransactionStateID] = @fldTransactionStateID"
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnection.Open()
                    'Prepare command and adapter objects
                    Using sqlCommand As New SqlClient.SqlCommand(strQuery, sqlConnection)
                        sqlCommand.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the Long argument, which maps to
                        ' bigint. The name must match @fldTransactionStateID in strQuery exactly.
                        sqlCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)
                        Using adpt As New SqlClient.SqlDataAdapter(sqlCommand)
                            'Load the table
                            Dim dt As New clsDtTransactionState
                            ' If no row has this ID the returned table is empty and no exception
                            ' is raised, so callers must check the row count.
                            adpt.Fill(dt)
                            Return dt
                        End Using
                    End Using
                    sqlConnection.Close()
                End Using

            Catch threadEx As ThreadAbortException
                ' The handling is the same two-stage scheme as the other select methods: thread
                ' aborts pass through unwrapped, and everything else becomes an
                ' ApplicationException.
                ptTrace.Exception(threadEx)
                Throw
            Catch ex As System.Exception
                ptTrace.Exception(ex)

                Throw New ApplicationException("clsDbTransactionState.GetDataTable: Error retrieving data from table ""TransactionState""" & ": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a typed DataTable containing records from the TransactionState table. 
    ''' </summary>
    Friend Shared Function GetDataTableSort( _
        ByVal strOrderBy As String,
        ByVal lngfldTransactionStateID As Long) As clsDtTransactionState

        ' Filters on one ID and sorts by caller text, so the sort only affects the result when
        ' more than one row shares the ID.
        Using ptTrace As New TraceObject()
            Try

                ' The ORDER BY text is concatenated into the statement itself. For example,
                ' "[fldTransactionStateDescription]" yields ... WHERE [fldTransactionStateID] =
                ' @fldTransactionStateID ORDER BY [fldTransactionStateDescription], while an empty
                ' value yields ORDER BY (SELECT NULL).
                Dim strQuery As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState] WHERE [fldTransactionStateID] = @fldTransactionStateID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnection.Open()
                    'Prepare command and adapter objects
                    Using sqlCommand As New SqlClient.SqlCommand(strQuery, sqlConnection)
                        sqlCommand.CommandTimeout = 60
                        ' Only the ID is bound as a parameter, and the sort text is already part
                        ' of strQuery.
                        sqlCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)
                        Using adpt As New SqlClient.SqlDataAdapter(sqlCommand)
                            'Load the table
                            Dim dt As New clsDtTransactionState
                            adpt.Fill(dt)
                            Return dt
                        End Using
                    End Using
                    sqlConnection.Close()
                End Using

            Catch threadEx As ThreadAbortException
                ' A thread abort is recorded through ptTrace and then rethrown unwrapped, as in
                ' the other methods.
                ptTrace.Exception(threadEx)

                Throw
            Catch ex As System.Exception
                ptTrace.Exception(ex)

                Throw New ApplicationException("clsDbTransactionState.GetDataTable: Error retrieving data from table ""TransactionState""" & ": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a DataSet containing records from the TransactionState table. 
    ''' </summary>
    Friend Shared Function GetDataSet() As clsDsTransactionState
        ' Returns every row with no filter and no sort, loaded into the typed DataSet rather than
        ' into a bare table.
        Using ptTrace As New TraceObject()
            Try
                Dim strQuery As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState]"
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnection.Open()
                    'Prepare command and adapter objects
                    Using sqlCommand As New SqlClient.SqlCommand(strQuery, sqlConnection)
                        sqlCommand.CommandTimeout = 60
                        Using adpt As New SqlClient.SqlDataAdapter(sqlCommand)
                            'Load the table
                            Dim ds As New clsDsTransactionState
                            ' The second argument names the source table mapping, so the rows land
                            ' in the table called TransactionState inside ds. With the adapter's
                            ' default settings, a name that matched no table in the DataSet would
                            ' cause Fill to add a new untyped table instead.
                            adpt.Fill(ds, "TransactionState")
                            Return ds
                        End Using
                    End Using
                    sqlConnection.Close()
                End Using

            Catch threadEx As ThreadAbortException
                ptTrace.Exception(threadEx)
                Throw
            Catch ex As System.Exception
                ptTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.GetDataSet: Error retrieving data from table ""TransactionState""" & ": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a typed DataSet containing records from the TransactionState table. 
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsTransactionState
        ' Returns all rows sorted by strOrderBy and wraps any failure with the GetDataSet prefix.
        Using ptTrace As New TraceObject()
            Try
                ' With no WHERE clause, ORDER BY follows FROM directly. For example,
                ' "[fldTransactionStateID] DESC" gives ... FROM [TransactionState] ORDER BY
                ' [fldTransactionStateID] DESC.
                Dim strQuery As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnection.Open()
                    'Prepare command and adapter objects
                    Using sqlCommand As New SqlClient.SqlCommand(strQuery, sqlConnection)
                        sqlCommand.CommandTimeout = 60
                        Using adpt As New SqlClient.SqlDataAdapter(sqlCommand)
                            'Load the table
                            Dim ds As New clsDsTransactionState
                            ' Rows are added to the TransactionState table of ds in the sequence
                            ' the server returns them.
                            adpt.Fill(ds, "TransactionState")
                            Return ds
                        End Using
                    End Using
                    sqlConnection.Close()
                End Using

            Catch threadEx As ThreadAbortException
                ptTrace.Exception(threadEx)
                Throw
            Catch ex As System.Exception
                ptTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.GetDataSet: Error retrieving data from table ""TransactionState""" & ": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a DataSet containing records from the TransactionState table. 
    ''' </summary>
    ''' <remarks>Multiple parameters are treated as AND conditions.</remarks>
    ''' <param name="aspParams">Values to select on. Each parameter name must be in the form @ColumnName.</param>
    Friend Shared Function GetDataSet(ParamArray aspParams() As SqlClient.SqlParameter) As clsDsTransactionState
        ' Unlike the Like variants, every parameter here becomes an equality test, even a String,
        ' so % or _ in a value is matched as ordinary text.
        Using ptTrace As New TraceObject()
            Try

                Dim lstParams As New List(Of String)
                Dim strQuery As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState]"
                'Build the where clause
                For Each asp As SqlClient.SqlParameter In aspParams
                    If Not asp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asp.ParameterName)
                    End If
                    ' For example, @fldTransactionStateActive with value True gives
                    ' [fldTransactionStateActive] = @fldTransactionStateActive.
                    lstParams.Add("[" & asp.ParameterName.Trim(New Char() {"@"c}) & "] = " & asp.ParameterName)
                Next
                ' Passing no parameters leaves out the WHERE clause and returns the whole table.
                If lstParams.Count > 0 Then
                    strQuery += " WHERE " & Join(lstParams.ToArray, " AND ")
                End If
                'Execute the query
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnection.Open()
                    'Prepare command and adapter objects
                    Using sqlCommand As New SqlClient.SqlCommand(strQuery, sqlConnection)
                        sqlCommand.CommandTimeout = 60
                        ' Each bound name equals a placeholder in strQuery, because both come from
                        ' the same ParameterName.
                        sqlCommand.Parameters.AddRange(aspParams)
                        Using adpt As New SqlClient.SqlDataAdapter(sqlCommand)
                            'Load the table
                            Dim ds As New clsDsTransactionState
                            adpt.Fill(ds, "TransactionState")
                            Return ds
                        End Using
                    End Using
                    sqlConnection.Close()
                End Using

            Catch threadEx As ThreadAbortException
                ptTrace.Exception(threadEx)
                Throw
            Catch ex As System.Exception
                ptTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.GetDataSet: Error retrieving data from table ""TransactionState""" & ": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a DataSet containing records from the TransactionState table. 
    ''' </summary>
    ''' <remarks>Multiple parameters are treated as AND conditions.</remarks>
    ''' <param name="strOrderBy">Sort criteria (i.e. OrderBy clause).</param>
    ''' <param name="aspParams">Values to select on. Each parameter name must be in the form @ColumnName.</param>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsTransactionState
        ' Uses the same equality-only filtering as GetDataSet(ParamArray) and then applies the
        ' caller's sort.
        Using ptTrace As New TraceObject()
            Try

                Dim lstParams As New List(Of String)
                Dim strQuery As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState]"
                'Build the where clause
                For Each asp As SqlClient.SqlParameter In aspParams
                    If Not asp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asp.ParameterName)
                    End If
                    lstParams.Add("[" & asp.ParameterName.Trim(New Char() {"@"c}) & "] = " & asp.ParameterName)
                Next
                If lstParams.Count > 0 Then
                    strQuery += " WHERE " & Join(lstParams.ToArray, " AND ")
                End If
                ' For example, strOrderBy "[fldTransactionStateDescription]" with a single
                ' parameter @fldTransactionStateActive gives WHERE [fldTransactionStateActive] =
                ' @fldTransactionStateActive ORDER BY [fldTransactionStateDescription].
                strQuery = strQuery & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Execute the query
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnection.Open()
                    'Prepare command and adapter objects
                    Using sqlCommand As New SqlClient.SqlCommand(strQuery, sqlConnection)
                        sqlCommand.CommandTimeout = 60
                        sqlCommand.Parameters.AddRange(aspParams)
                        Using adpt As New SqlClient.SqlDataAdapter(sqlCommand)
                            'Load the table
                            Dim ds As New clsDsTransactionState
                            ' The sorted rows fill the TransactionState table of ds in server
                            ' order.
                            adpt.Fill(ds, "TransactionState")
                            Return ds
                        End Using
                    End Using
                    sqlConnection.Close()
                End Using

            Catch threadEx As ThreadAbortException
                ptTrace.Exception(threadEx)
                Throw
            Catch ex As System.Exception
                ptTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.GetDataSet: Error retrieving data from table ""TransactionState""" & ": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Filters the same way as GetDataTableLike, with String values compared using LIKE, other
    ''' values using equality, and all conditions joined by AND. The rows are loaded into the
    ''' TransactionState table of the typed DataSet.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ParamArray aspParams() As SqlClient.SqlParameter) As clsDsTransactionState
        Using ptTrace As New TraceObject()
            Try

                Dim lstParams As New List(Of String)
                Dim strQuery As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState]"
                'Build the where clause
                For Each asp As SqlClient.SqlParameter In aspParams
                    If Not asp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asp.ParameterName)
                    End If
                    ' For example, @fldTransactionStateDescription with value "%ed" and
                    ' @fldTransactionStateID with value 3L give WHERE
                    ' [fldTransactionStateDescription] LIKE @fldTransactionStateDescription AND
                    ' [fldTransactionStateID] = @fldTransactionStateID.
                    If TypeOf asp.Value Is String Then
                        lstParams.Add("[" & asp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & asp.ParameterName)
                    Else
                        lstParams.Add("[" & asp.ParameterName.Trim(New Char() {"@"c}) & "] = " & asp.ParameterName)
                    End If
                Next
                If lstParams.Count > 0 Then
                    strQuery += " WHERE " & Join(lstParams.ToArray, " AND ")
                End If
                'Execute the query
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnection.Open()
                    'Prepare command and adapter objects
                    Using sqlCommand As New SqlClient.SqlCommand(strQuery, sqlConnection)
                        sqlCommand.CommandTimeout = 60
                        ' The bound values supply both the LIKE patterns and the equality operands
                        ' named in the WHERE text.
                        sqlCommand.Parameters.AddRange(aspParams)
                        Using adpt As New SqlClient.SqlDataAdapter(sqlCommand)
                            'Load the table
                            Dim ds As New clsDsTransactionState
                            adpt.Fill(ds, "TransactionState")
                            Return ds
                        End Using
                    End Using
                    sqlConnection.Close()
                End Using

            Catch threadEx As ThreadAbortException
                ptTrace.Exception(threadEx)
                Throw
            Catch ex As System.Exception
                ptTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.GetDataSet: Error retrieving data from table ""TransactionState""" & ": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the LIKE filtering of GetDataSetLike with a caller-supplied sort.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsTransactionState
        Using ptTrace As New TraceObject()
            Try

                Dim lstParams As New List(Of String)
                Dim strQuery As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState]"
                'Build the where clause
                For Each asp As SqlClient.SqlParameter In aspParams
                    If Not asp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asp.ParameterName)
                    End If
                    If TypeOf asp.Value Is String Then
                        lstParams.Add("[" & asp.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & asp.ParameterName)
                    Else
                        lstParams.Add("[" & asp.ParameterName.Trim(New Char() {"@"c}) & "] = " & asp.ParameterName)
                    End If
                Next
                If lstParams.Count > 0 Then
                    strQuery += " WHERE " & Join(lstParams.ToArray, " AND ")
                End If
                ' The WHERE clause is finished before ORDER BY is added. If the sort were appended
                ' first, WHERE would follow it and the statement would not parse.
                strQuery = strQuery & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Execute the query
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnection.Open()
                    'Prepare command and adapter objects
                    Using sqlCommand As New SqlClient.SqlCommand(strQuery, sqlConnection)
                        sqlCommand.CommandTimeout = 60
                        sqlCommand.Parameters.AddRange(aspParams)
                        Using adpt As New SqlClient.SqlDataAdapter(sqlCommand)
                            'Load the table
                            Dim ds As New clsDsTransactionState
                            ' Fill loads the filtered, sorted rows into the TransactionState table
                            ' of ds.
                            adpt.Fill(ds, "TransactionState")
                            Return ds
                        End Using
                    End Using
                    sqlConnection.Close()
                End Using

            Catch threadEx As ThreadAbortException
                ptTrace.Exception(threadEx)
                Throw
            Catch ex As System.Exception
                ptTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.GetDataSet: Error retrieving data from table ""TransactionState""" & ": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a DataSet containing records from the TransactionState table. 
    ''' </summary>
    Friend Shared Function GetDataSet( _
        ByVal lngfldTransactionStateID As Long) As clsDsTransactionState

        ' Performs a single-ID lookup that returns a typed DataSet. The query and result match
        ' GetRecord(Long), and only the prefix of the error text differs.
        Using ptTrace As New TraceObject()
            Try

                Dim strQuery As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState] WHERE [fldTransactionStateID] = @fldTransactionStateID"
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnection.Open()
                    'Prepare command and adapter objects
                    Using sqlCommand As New SqlClient.SqlCommand(strQuery, sqlConnection)
                        sqlCommand.CommandTimeout = 60
                        ' The Long is bound as bigint. If no row has that ID, the TransactionState
                        ' table in ds is left empty.
                        sqlCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)
                        Using adpt As New SqlClient.SqlDataAdapter(sqlCommand)
                            'Load the table
                            Dim ds As New clsDsTransactionState
                            adpt.Fill(ds, "TransactionState")
                            Return ds
                        End Using
                    End Using
                    sqlConnection.Close()
                End Using

            Catch threadEx As ThreadAbortException
                ptTrace.Exception(threadEx)
                Throw
            Catch ex As System.Exception
                ptTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.GetDataSet: Error retrieving data from table ""TransactionState""" & ": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a DataSet containing records from the TransactionState table. 
    ''' </summary>
    Friend Shared Function GetDataSetSort( _
        ByVal strOrderBy As String,
        ByVal lngfldTransactionStateID As Long) As clsDsTransactionState

        Using ptTrace As New TraceObject()
            Try

                ' For example, strOrderBy Nothing with ID 5 runs ... WHERE [fldTransactionStateID]
                ' = @fldTransactionStateID ORDER BY (SELECT NULL), with @fldTransactionStateID
                ' bound to 5.
                Dim strQuery As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState] WHERE [fldTransactionStateID] = @fldTransactionStateID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnection.Open()
                    'Prepare command and adapter objects
                    Using sqlCommand As New SqlClient.SqlCommand(strQuery, sqlConnection)
                        sqlCommand.CommandTimeout = 60
                        ' Only the ID is bound, and the sort text is already fixed inside
                        ' strQuery.
                        sqlCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)
                        Using adpt As New SqlClient.SqlDataAdapter(sqlCommand)
                            'Load the table
                            Dim ds As New clsDsTransactionState
                            adpt.Fill(ds, "TransactionState")
                            Return ds
                        End Using
                    End Using
                    sqlConnection.Close()
                End Using

            Catch threadEx As ThreadAbortException
                ptTrace.Exception(threadEx)
                Throw
            Catch ex As System.Exception
                ptTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.GetDataSet: Error retrieving data from table ""TransactionState""" & ": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a DataSet containing one record from the TransactionState table using the primary key. 
    ''' </summary>
    Friend Shared Function GetRecord( _
        ByVal lngfldTransactionStateID As Long) As clsDsTransactionState

        ' Fetches rows by ID into a typed DataSet. Failures carry a GetRecord prefix in the
        ' ApplicationException message, which tells them apart in logs from the GetDataSet
        ' overloads that run the same query.
        Using ptTrace As New TraceObject()
            Try

                Dim strQuery As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState] WHERE [fldTransactionStateID] = @fldTransactionStateID"
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnection.Open()
                    'Prepare command and adapter objects
                    Using sqlCommand As New SqlClient.SqlCommand(strQuery, sqlConnection)
                        sqlCommand.CommandTimeout = 60
                        ' If no row has the ID, the returned DataSet holds an empty
                        ' TransactionState table rather than raising an error.
                        sqlCommand.Parameters.AddWithValue("@fldTransactionStateID", lngfldTransactionStateID)
                        Using adpt As New SqlClient.SqlDataAdapter(sqlCommand)
                            'Load the table
                            Dim ds As New clsDsTransactionState
                            adpt.Fill(ds, "TransactionState")
                            Return ds
                        End Using
                    End Using
                    sqlConnection.Close()
                End Using

            Catch threadEx As ThreadAbortException
                ptTrace.Exception(threadEx)
                Throw
            Catch ex As System.Exception
                ptTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransactionState.GetRecord: Error retrieving data from table ""TransactionState""" & ": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets a DataSet containing records from the TransactionState table using multiple parameters. 
    ''' </summary>
    ''' <remarks>Multiple parameters are treated as AND conditions.</remarks>
    Friend Shared Function GetRecord(ParamArray aspParams() As SqlClient.SqlParameter) As clsDsTransactionState
        ' Uses equality-only filtering over any number of parameters, with the same query shape as
        ' GetDataSet(ParamArray). It returns every matching row, and every row in the table when
        ' no parameter is given.
        Using ptTrace As New TraceObject()
            Try
                'Declare query string and populate it for each parameter
                Dim lstParams As New List(Of String)
                Dim strQuery As String = "SELECT [fldTransactionStateID], [fldTransactionStateDescription], [fldTransactionStateActive] FROM [TransactionState]"
                'Build the where clause
                For Each asp As SqlClient.SqlParameter In aspParams
                    If Not asp.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & asp.ParameterName)
                    End If
                    ' For example, @fldTransactionStateID with value 7L gives
                    ' [fldTransactionStateID] = @fldTransactionStateID, with 7 supplied through
                    ' the bound parameter.
                    lstParams.Add("[" & asp.ParameterName.Trim(New Char() {"@"c}) & "] = " & asp.ParameterName)
                Next
                If lstParams.Count > 0 Then
                    strQuery += " WHERE " & Join(lstParams.ToArray, " AND ")
                End If
                'Execute the query
                Using sqlConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    sqlConnection.Open()
                    'Prepare command and adaptor objects
                    Using sqlCommand As New SqlClient.SqlCommand(strQuery, sqlConnection)
                        sqlCommand.CommandTimeout = 60
                        sqlCommand.Parameters.AddRange(aspParams)
                        Using adpt As New SqlClient.SqlDataAdapter(sqlCommand)
                            'Load the table
                            Dim ds As New clsDsTransactionState
                            adpt.Fill(ds, "TransactionState")
                            ' The whole result lands in the TransactionState table of ds, so
                            ' callers that want a single record take it from that table's rows.
                            Return ds
                        End Using
                    End Using
                    sqlConnection.Close()
                End Using

            Catch threadEx As ThreadAbortException
                ptTrace.Exception(threadEx)
                Throw
            Catch ex As System.Exception
                ptTrace.Exception(ex)
                ' The original exception remains available as InnerException, and its message is
                ' appended after the GetRecord prefix.
                Throw New ApplicationException("clsDbTransactionState.GetRecord: Error retrieving data from table ""TransactionState""" & ": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

End Class

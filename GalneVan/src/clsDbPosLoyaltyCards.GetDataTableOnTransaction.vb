Imports System.Data
Imports System.Data.SqlClient
Imports System.Threading

Partial Public NotInheritable Class clsDbPosLoyaltyCards

#Region "Data Access Methods"

#Region "Get Data Row Methods"

    ''' <summary>
    ''' This function retrieves a single row from the table based on the where predicate.
    ''' </summary>
    ''' <returns>The <see cref="clsDbPosLoyaltyCards.clsDrPosLoyaltyCards"></see> object containing the row read.</returns>
    Friend Shared Function GetDataRow(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDrPosLoyaltyCards

        ' Returns Nothing when no row matches. When several rows match, only the first one
        ' read is kept, and with no ORDER BY the server decides which row that is.
        Using trcTrace As New TraceObject()
            'Instantiate data row to null
            Dim drRow As clsDrPosLoyaltyCards = Nothing

            ' Each command here waits up to 60 seconds, twice the ADO.NET default of 30. A
            ' timeout raises a SqlException, which is wrapped below like any other failure.
            Try

                'Create the sql statement to retrieve the given records.
                Dim strSQL As String
                Dim strWhere As New List(Of String)
                Dim objParam As SqlParameter

                strSQL = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

                ' These same SqlParameter objects are added to the command below. A parameter
                ' already held by another command's collection is refused, so callers must
                ' pass new parameter objects on each call.
                For Each objParam In aspParams
                    ' Each parameter name serves as both the column name and the placeholder,
                    ' so a name without the leading '@' cannot form either. This exception is
                    ' raised inside the Try, so it reaches the caller wrapped in the
                    ' ApplicationException below.
                    If Not objParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    ' The column is the parameter name with '@' trimmed from both ends, so
                    ' "@CardNumber" yields "[CardNumber] = @CardNumber". The name must spell
                    ' an existing column of PosLoyaltyCards, or the server rejects the
                    ' statement.
                    strWhere.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParam.ParameterName)
                Next

                ' With no parameters there is no WHERE clause and every row is read. Two
                ' parameters give, for example, " WHERE [CardNumber] = @CardNumber AND
                ' [CustomerID] = @CustomerID".
                If strWhere.Count > 0 Then strSQL &= " WHERE " & Join(strWhere.ToArray(), " AND ")

                'Create the command object.
                Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'Set the command timeout
                    sqlCommand.CommandTimeout = 60

                    'Add the parameters. ADO Pattern.
                    sqlCommand.Parameters.AddRange(aspParams)

                    'Retrieve data over the connection from the server.
                    Using daData As New SqlDataAdapter(sqlCommand)

                        'Create and fill in a datatable filled with the specified rows.
                        Using dt As New clsDtPosLoyaltyCards()
                            ' Fill opens the connection if it is closed and closes it again
                            ' afterwards. An already open connection, as a transaction needs,
                            ' is left open.
                            daData.Fill(dt)
                            If dt.Rows.Count > 0 Then
                                ' The cast only succeeds if clsDtPosLoyaltyCards creates
                                ' clsDrPosLoyaltyCards rows. An InvalidCastException would be
                                ' wrapped by the catch below like any other failure.
                                drRow = DirectCast(dt.Rows(0), clsDrPosLoyaltyCards)
                            End If
                        End Using

                    End Using

                End Using

            Catch ex1 As Threading.ThreadAbortException
                ' A thread abort is traced and rethrown unchanged rather than wrapped, so the
                ' caller still sees the abort itself.
                trcTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                ' All other failures become one ApplicationException naming the table, with
                ' the original kept as InnerException. This includes SQL errors and the
                ' missing '@' check above.
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataRow: Error retrieving data from table " & Chr(34) & "PosLoyaltyCards" & Chr(34) & ": " & ex.Message, ex)
            End Try
            'Return the data row.
            Return drRow

        End Using

    End Function


    ''' <summary>
    ''' This function retrieves a single row from the table based on the where predicate.
    ''' </summary>
    ''' <returns>The <see cref="clsDbPosLoyaltyCards.clsDrPosLoyaltyCards"></see> object containing the row read.</returns>
    Friend Shared Function GetDataRowLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDrPosLoyaltyCards

        ' Works like the filtered GetDataRow, except that string values are matched with LIKE.
        ' A value such as "1234%" on @CardNumber returns the first card whose number starts
        ' with 1234.
        Using trcTrace As New TraceObject()
            'Instantiate data row to null
            Dim drRow As clsDrPosLoyaltyCards = Nothing

            Try

                'Create the sql statement to retrieve the given records.
                Dim strSQL As String
                Dim strWhere As New List(Of String)
                Dim objParam As SqlParameter

                strSQL = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

                For Each objParam In aspParams
                    If Not objParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    ' Only values of .NET type String get LIKE. The pattern characters % and _
                    ' must be in the value itself, and a string without them matches much as
                    ' "=" would.
                    If TypeOf objParam.Value Is String Then
                        strWhere.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & objParam.ParameterName)
                    Else
                        ' Non-string values, such as a Guid card id or a Boolean active flag,
                        ' keep an exact match.
                        strWhere.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParam.ParameterName)
                    End If
                Next

                If strWhere.Count > 0 Then strSQL &= " WHERE " & Join(strWhere.ToArray(), " AND ")

                'Create the command object.
                Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'Set the command timeout
                    sqlCommand.CommandTimeout = 60

                    'Add the parameters. ADO Pattern.
                    sqlCommand.Parameters.AddRange(aspParams)

                    'Retrieve data over the connection from the server.
                    Using daData As New SqlDataAdapter(sqlCommand)

                        'Create and fill in a datatable filled with the specified rows.
                        Using dt As New clsDtPosLoyaltyCards()
                            daData.Fill(dt)
                            ' With pattern filters, several matching rows is the usual case,
                            ' and only the first one read comes back.
                            If dt.Rows.Count > 0 Then
                                drRow = DirectCast(dt.Rows(0), clsDrPosLoyaltyCards)
                            End If
                        End Using

                    End Using

                End Using

            Catch ex1 As Threading.ThreadAbortException
                trcTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataRow: Error retrieving data from table " & Chr(34) & "PosLoyaltyCards" & Chr(34) & ": " & ex.Message, ex)
            End Try
            'Return the data row.
            Return drRow

        End Using

    End Function


    ''' <summary>
    ''' This function retrieves a DataRow from the table where the primary key matches the given parameters.
    ''' </summary>
    ''' <param name="guidCardID">Type: <see cref="System.Guid"></see></param>
    ''' <returns>The <see cref="clsDbPosLoyaltyCards.clsDrPosLoyaltyCards"></see> object containing the requested DataRow.</returns>
    Friend Shared Function GetDataRow(scConnection As SqlConnection, stTransaction As SqlTransaction, guidCardID As Guid) As clsDrPosLoyaltyCards

        ' Looks up a single card by its id. Nothing means no card has that id.
        Using trcTrace As New TraceObject()
            'Instantiate data row to null
            Dim drRow As clsDrPosLoyaltyCards = Nothing

            Try

                'Create the sql statement to retrieve the given records.
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] " _
                                        & "FROM [PosLoyaltyCards] " _
                                        & "WHERE [CardID] = @CardID"

                'Create the command object.
                Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'Set the command timeout
                    sqlCommand.CommandTimeout = 60

                    'Add the parameters. ADO Pattern.
                    sqlCommand.Parameters.AddWithValue("@CardID", guidCardID)

                    'Retrieve data over the connection from the server.
                    Using daData As New SqlDataAdapter(sqlCommand)

                        'Create and fill in a datatable filled with the specified rows.
                        Using dt As New clsDtPosLoyaltyCards()
                            daData.Fill(dt)
                            'Only one row is returned since the where clause is on the table primary key.
                            If dt.Rows.Count > 0 Then
                                drRow = DirectCast(dt.Rows(0), clsDrPosLoyaltyCards)
                            End If
                        End Using

                    End Using

                End Using

            Catch ex1 As Threading.ThreadAbortException
                trcTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataRow: Error retrieving data from table " & Chr(34) & "PosLoyaltyCards" & Chr(34) & ": " & ex.Message, ex)
            End Try
            'Return the data row.
            Return drRow

        End Using

    End Function
#End Region

#Region "Get Data Table Methods"

    ''' <summary>
    ''' This function retrieves all rows in the table.
    ''' </summary>
    ''' <returns>The <see cref="clsDbPosLoyaltyCards.clsDtPosLoyaltyCards"></see> object containing the table rows.</returns>
    Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDtPosLoyaltyCards

        ' Reads the whole table with no filter. An empty table yields an empty
        ' clsDtPosLoyaltyCards, not Nothing.
        Using trcTrace As New TraceObject()

            Try


                'Create the sql statement to retrieve the given records.
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] " _
                                        & "FROM [PosLoyaltyCards]"

                'Create the command object.
                Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'Set the command timeout
                    sqlCommand.CommandTimeout = 60

                    'Retrieve data over the connection from the server.
                    Using daData As New SqlDataAdapter(sqlCommand)

                        'Create and fill in a datatable filled with the specified rows.
                        Dim dt As New clsDtPosLoyaltyCards()
                        ' dt is not in a Using block because it is returned. Disposing it is
                        ' the caller's job.
                        daData.Fill(dt)
                        'Return the data table.
                        Return dt

                    End Using

                End Using

            Catch ex1 As Threading.ThreadAbortException
                trcTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataTable: Error retrieving data from table " & Chr(34) & "PosLoyaltyCards" & Chr(34) & ": " & ex.Message, ex)
            End Try

        End Using

    End Function
    ''' <summary>
    ''' This function retrieves all rows in the table.
    ''' </summary>
    ''' <returns>The <see cref="clsDbPosLoyaltyCards.clsDtPosLoyaltyCards"></see> object containing the table rows.</returns>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDtPosLoyaltyCards

        ' strOrderBy is appended as SQL text after ORDER BY, so it must be a valid column list
        ' such as "[CardNumber] DESC".
        Using trcTrace As New TraceObject()

            Try


                'Create the sql statement to retrieve the given records.
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] " _
                                        & "FROM [PosLoyaltyCards] " _
                                        & "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Create the command object.
                Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'Set the command timeout
                    sqlCommand.CommandTimeout = 60

                    'Retrieve data over the connection from the server.
                    Using daData As New SqlDataAdapter(sqlCommand)

                        'Create and fill in a datatable filled with the specified rows.
                        Dim dt As New clsDtPosLoyaltyCards()
                        daData.Fill(dt)
                        'Return the data table.
                        Return dt

                    End Using

                End Using

            Catch ex1 As Threading.ThreadAbortException
                trcTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataTable: Error retrieving data from table " & Chr(34) & "PosLoyaltyCards" & Chr(34) & ": " & ex.Message, ex)
            End Try

        End Using

    End Function


    ''' <summary>
    ''' This function retrieves all rows in the table.
    ''' </summary>
    ''' <returns>The <see cref="clsDbPosLoyaltyCards.clsDtPosLoyaltyCards"></see> object containing the table rows.</returns>
    Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtPosLoyaltyCards

        ' Filtered read where every parameter adds an equality test, all joined with AND. No
        ' parameters returns the whole table, and no match returns an empty table.
        Using trcTrace As New TraceObject()

            Try

                'Create the sql statement to retrieve the given records.
                Dim strSQL As String
                Dim strWhere As New List(Of String)
                Dim objParam As SqlParameter

                strSQL = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

                ' The same '@' rule and name-to-column mapping as in the filtered GetDataRow
                ' apply here.
                For Each objParam In aspParams
                    If Not objParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    strWhere.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParam.ParameterName)
                Next

                If strWhere.Count > 0 Then strSQL &= " WHERE " & Join(strWhere.ToArray(), " AND ")

                'Create the command object.
                Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'Set the command timeout
                    sqlCommand.CommandTimeout = 60

                    'Add the parameters. ADO Pattern.
                    sqlCommand.Parameters.AddRange(aspParams)

                    'Retrieve data over the connection from the server.
                    Using daData As New SqlDataAdapter(sqlCommand)

                        'Create and fill in a datatable filled with the specified rows.
                        Dim dt As New clsDtPosLoyaltyCards()
                        daData.Fill(dt)
                        'Return the data table.
                        Return dt

                    End Using

                End Using

            Catch ex1 As Threading.ThreadAbortException
                trcTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataTable: Error retrieving data from table " & Chr(34) & "PosLoyaltyCards" & Chr(34) & ": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' This function retrieves all rows in the table.
    ''' </summary>
    ''' <returns>The <see cref="clsDbPosLoyaltyCards.clsDtPosLoyaltyCards"></see> object containing the table rows.</returns>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtPosLoyaltyCards

        ' Filtered read with equality tests as in GetDataTable, followed by the caller's
        ' ordering.
        Using trcTrace As New TraceObject()

            Try

                'Create the sql statement to retrieve the given records.
                Dim strSQL As String
                Dim strWhere As New List(Of String)
                Dim objParam As SqlParameter

                strSQL = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

                For Each objParam In aspParams
                    If Not objParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    strWhere.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParam.ParameterName)
                Next

                If strWhere.Count > 0 Then strSQL &= " WHERE " & Join(strWhere.ToArray(), " AND ")

                ' ORDER BY must follow the WHERE clause, so it is appended only after the
                ' filters are joined. strOrderBy is still required when no parameters are
                ' given.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Create the command object.
                Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'Set the command timeout
                    sqlCommand.CommandTimeout = 60

                    'Add the parameters. ADO Pattern.
                    sqlCommand.Parameters.AddRange(aspParams)

                    'Retrieve data over the connection from the server.
                    Using daData As New SqlDataAdapter(sqlCommand)

                        'Create and fill in a datatable filled with the specified rows.
                        Dim dt As New clsDtPosLoyaltyCards()
                        daData.Fill(dt)
                        'Return the data table.
                        Return dt

                    End Using

                End Using

            Catch ex1 As Threading.ThreadAbortException
                trcTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataTable: Error retrieving data from table " & Chr(34) & "PosLoyaltyCards" & Chr(34) & ": " & ex.Message, ex)
            End Try

        End Using

    End Function


    ''' <summary>
    ''' This function retrieves all rows in the table.
    ''' </summary>
    ''' <returns>The <see cref="clsDbPosLoyaltyCards.clsDtPosLoyaltyCards"></see> object containing the table rows.</returns>
    Friend Shared Function GetDataTableLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtPosLoyaltyCards

        ' Returns all cards matching every filter, joined with AND. String values are LIKE
        ' patterns and other values must match exactly. No parameters returns the whole table.
        Using trcTrace As New TraceObject()

            Try

                'Create the sql statement to retrieve the given records.
                Dim strSQL As String
                Dim strWhere As New List(Of String)
                Dim objParam As SqlParameter

                strSQL = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

                For Each objParam In aspParams
                    If Not objParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    ' The test is on the .NET type of Value, not its SqlDbType, so a string
                    ' sent for a non-text column still gets LIKE.
                    If TypeOf objParam.Value Is String Then
                        strWhere.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & objParam.ParameterName)
                    Else
                        strWhere.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParam.ParameterName)
                    End If
                Next

                If strWhere.Count > 0 Then strSQL &= " WHERE " & Join(strWhere.ToArray(), " AND ")

                'Create the command object.
                Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'Set the command timeout
                    sqlCommand.CommandTimeout = 60

                    'Add the parameters. ADO Pattern.
                    sqlCommand.Parameters.AddRange(aspParams)

                    'Retrieve data over the connection from the server.
                    Using daData As New SqlDataAdapter(sqlCommand)

                        'Create and fill in a datatable filled with the specified rows.
                        Dim dt As New clsDtPosLoyaltyCards()
                        daData.Fill(dt)
                        'Return the data table.
                        Return dt

                    End Using

                End Using

            Catch ex1 As Threading.ThreadAbortException
                trcTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataTable: Error retrieving data from table " & Chr(34) & "PosLoyaltyCards" & Chr(34) & ": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' This function retrieves all rows in the table.
    ''' </summary>
    ''' <returns>The <see cref="clsDbPosLoyaltyCards.clsDtPosLoyaltyCards"></see> object containing the table rows.</returns>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams() As SqlParameter) As clsDtPosLoyaltyCards

        ' Combines the LIKE filtering of GetDataTableLike with the ordering of
        ' GetDataTableSort.
        Using trcTrace As New TraceObject()

            Try

                'Create the sql statement to retrieve the given records.
                Dim strSQL As String
                Dim strWhere As New List(Of String)
                Dim objParam As SqlParameter

                strSQL = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] FROM [PosLoyaltyCards]"

                For Each objParam In aspParams
                    If Not objParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    If TypeOf objParam.Value Is String Then
                        strWhere.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & objParam.ParameterName)
                    Else
                        strWhere.Add("[" & objParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & objParam.ParameterName)
                    End If
                Next

                If strWhere.Count > 0 Then strSQL &= " WHERE " & Join(strWhere.ToArray(), " AND ")

                ' Appended after the WHERE clause for the same reason as in GetDataTableSort,
                ' and it must be valid even with no filters.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Create the command object.
                Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'Set the command timeout
                    sqlCommand.CommandTimeout = 60

                    'Add the parameters. ADO Pattern.
                    sqlCommand.Parameters.AddRange(aspParams)

                    'Retrieve data over the connection from the server.
                    Using daData As New SqlDataAdapter(sqlCommand)

                        'Create and fill in a datatable filled with the specified rows.
                        Dim dt As New clsDtPosLoyaltyCards()
                        daData.Fill(dt)
                        'Return the data table.
                        Return dt

                    End Using

                End Using

            Catch ex1 As Threading.ThreadAbortException
                trcTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataTable: Error retrieving data from table " & Chr(34) & "PosLoyaltyCards" & Chr(34) & ": " & ex.Message, ex)
            End Try

        End Using

    End Function


    ''' <summary>
    ''' This function retrieves rows from the table based on the where predicate.
    ''' </summary>
    ''' <param name="guidCardID">Type: <see cref="System.Guid"></see></param>
    ''' <returns>The <see cref="clsDbPosLoyaltyCards.clsDtPosLoyaltyCards"></see> object containing the requested table rows.</returns>
    Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction, guidCardID As Guid) As clsDtPosLoyaltyCards

        ' Returns a table holding at most one row, the card with this id, or an empty table if
        ' no card has it.
        Using trcTrace As New TraceObject()

            Try

                'Create the sql statement to retrieve the given records.
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] " _
                                        & "FROM [PosLoyaltyCards] " _
                                        & "WHERE [CardID] = @CardID"

                'Create the command object.
                Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'Set the command timeout
                    sqlCommand.CommandTimeout = 60

                    'Add the parameters. ADO Pattern.
                    sqlCommand.Parameters.AddWithValue("@CardID", guidCardID)

                    'Retrieve data over the connection from the server.
                    Using daData As New SqlDataAdapter(sqlCommand)

                        'Create and fill in a datatable filled with the specified rows.
                        Dim dt As New clsDtPosLoyaltyCards()
                        daData.Fill(dt)
                        'Return the data table.
                        Return dt

                    End Using

                End Using
            Catch ex1 As Threading.ThreadAbortException
                trcTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataTable: Error retrieving data from table " & Chr(34) & "PosLoyaltyCards" & Chr(34) & ": " & ex.Message, ex)
            End Try

        End Using

    End Function
    ''' <summary>
    ''' This function retrieves rows from the table based on the where predicate.
    ''' </summary>
    ''' <param name="guidCardID">Type: <see cref="System.Guid"></see></param>
    ''' <returns>The <see cref="clsDbPosLoyaltyCards.clsDtPosLoyaltyCards"></see> object containing the requested table rows.</returns>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, guidCardID As Guid) As clsDtPosLoyaltyCards

        ' With the filter on the primary key at most one row comes back, so strOrderBy changes
        ' no order. It is still inserted into the statement and must be valid SQL.
        Using trcTrace As New TraceObject()

            Try

                'Create the sql statement to retrieve the given records.
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] " _
                                        & "FROM [PosLoyaltyCards] " _
                                        & "WHERE [CardID] = @CardID " _
                                        & "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Create the command object.
                Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'Set the command timeout
                    sqlCommand.CommandTimeout = 60

                    'Add the parameters. ADO Pattern.
                    sqlCommand.Parameters.AddWithValue("@CardID", guidCardID)

                    'Retrieve data over the connection from the server.
                    Using daData As New SqlDataAdapter(sqlCommand)

                        'Create and fill in a datatable filled with the specified rows.
                        Dim dt As New clsDtPosLoyaltyCards()
                        daData.Fill(dt)
                        'Return the data table.
                        Return dt

                    End Using

                End Using
            Catch ex1 As Threading.ThreadAbortException
                trcTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataTable: Error retrieving data from table " & Chr(34) & "PosLoyaltyCards" & Chr(34) & ": " & ex.Message, ex)
            End Try

        End Using

    End Function
#End Region

#Region "Get Data Set Methods"

    ''' <summary>
    ''' This function retrieves all rows in the table.
    ''' </summary>
    ''' <returns>The <see cref="clsDbPosLoyaltyCards.clsDsPosLoyaltyCards"></see> object containing the table rows.</returns>
    Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDsPosLoyaltyCards

        ' Returns a typed data set instead of a table, with the rows placed in its table named
        ' "PosLoyaltyCards".
        Using trcTrace As New TraceObject()

            Try


                'Create the sql statement to retrieve the given records.
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] " _
                                        & "FROM [PosLoyaltyCards]"

                'Create the command object.
                Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'Set the command timeout
                    sqlCommand.CommandTimeout = 60

                    'Retrieve data over the connection from the server.
                    Using daData As New SqlDataAdapter(sqlCommand)

                        'Create and fill in a dataset filled with the specified rows.
                        Dim ds As New clsDsPosLoyaltyCards()
                        ' The name passed to Fill selects the target table in the data set. If
                        ' clsDsPosLoyaltyCards has no table of that name, Fill adds a new one
                        ' and the rows go there.
                        daData.Fill(ds, "PosLoyaltyCards")
                        'Return the data set.
                        Return ds

                    End Using

                End Using

            Catch ex1 As Threading.ThreadAbortException
                trcTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataSet: Error retrieving data from table " & Chr(34) & "PosLoyaltyCards" & Chr(34) & ": " & ex.Message, ex)
            End Try

        End Using

    End Function
    ''' <summary>
    ''' This function retrieves all rows in the table.
    ''' </summary>
    ''' <returns>The <see cref="clsDbPosLoyaltyCards.clsDsPosLoyaltyCards"></see> object containing the table rows.</returns>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDsPosLoyaltyCards

        ' Same as GetDataSet, with the ORDER BY rules of GetDataTableSort.
        Using trcTrace As New TraceObject()

            Try


                'Create the sql statement to retrieve the given records.
                Dim strSQL As String = "SELECT [CardID], [CardNumber], [CardActive], [CardBalance], [CardCreatedDate], [CardIssuedDate], [CustomerID], [Notes] " _
                                        & "FROM [PosLoyaltyCards] " _
                                        & "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Create the command object.
                Using sqlCommand As New SqlCommand(strSQL, scConnection, stTransaction)

                    'Set the command timeout
                    sqlCommand.CommandTimeout = 60

                    'Retrieve data over the connection from the server.
                    Using daData As New SqlDataAdapter(sqlCommand)

                        'Create and fill in a dataset filled with the specified rows.
                        Dim ds As New clsDsPosLoyaltyCards()
                        ' The data set is returned without being disposed, so disposing it is
                        ' the caller's job.
                        daData.Fill(ds, "PosLoyaltyCards")
                        'Return the data set.
                        Return ds

                    End Using

                End Using

            Catch ex1 As Threading.ThreadAbortException
                trcTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                trcTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCards.GetDataSet: Error retrieving data from table " & Chr(34) & "PosLoyaltyCards" & Chr(34) & ": " & ex.Message, ex)
            End Try

        End Using

    End Function


#End Region

#End Region

End Class

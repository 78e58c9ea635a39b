Imports System.Data.SqlClient
Imports System.Threading
Imports GalneVan.modPerformance

Partial Public NotInheritable Class clsDbPosLoyaltyCardLogs
    ''' <summary>Returns an instance of <see cref="clsDrPosLoyaltyCardLogs">clsDrPosLoyaltyCardLogs</see> (a sub-class of <see cref="System.Data.DataRow">System.Data.DataRow</see>) that contains the requested data for the specified record.</summary>
    ''' <param name="scConnection">Database connection to use.</param>
    ''' <param name="guidCardLogID">The required value for the primary key of the requested record.</param>
    ''' <returns>An instance of <see cref="clsDrPosLoyaltyCardLogs">clsDrPosLoyaltyCardLogs</see> containing the requested data. If no matching record was found, this method returns Nothing/Null.</returns>
    ''' <exception cref="System.ApplicationException">Thrown in the event of a database error.</exception>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal guidCardLogID As System.Guid) As clsDrPosLoyaltyCardLogs
        ' The trace object wraps the whole method, so it is disposed on every exit, including the
        ' rethrows below.
        Using ptoTrace As New TraceObject
            Dim drReturn As clsDrPosLoyaltyCardLogs = Nothing
            Try
                ' The filter is on the primary key column alone, so at most one row is expected,
                ' and only the first row read is returned.
                Dim strSql As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs] WHERE [CardLogID] = @CardLogID"
                Using scCommand As New SqlCommand(strSql, scConnection)
                    ' Sixty seconds, twice the SqlCommand default of 30. Every command in this
                    ' class uses the same limit.
                    scCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Guid, so the parameter is sent as
                    ' uniqueidentifier.
                    scCommand.Parameters.AddWithValue("@CardLogID", guidCardLogID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        Using dtTable As New clsDtPosLoyaltyCardLogs
                            ' Fill opens a closed connection and closes it again afterward. A
                            ' connection that is already open is left open, so the caller keeps
                            ' control of the connection state.
                            sdaAdapter.Fill(dtTable)
                            If dtTable.Rows.Count > 0 Then
                                ' The cast requires the table type to produce rows of type
                                ' clsDrPosLoyaltyCardLogs. Otherwise it throws
                                ' InvalidCastException, which the general handler below wraps.
                                drReturn = CType(dtTable.Rows(0), clsDrPosLoyaltyCardLogs)
                            End If
                        End Using
                    End Using
                End Using
            Catch ex As ThreadAbortException
                ' This is caught ahead of the general handler so that an abort is traced and
                ' rethrown with its own type instead of being wrapped in ApplicationException.
                ptoTrace.Exception(ex)
                ' A bare Throw keeps the original stack trace.
                Throw
            Catch ex As Exception
                ptoTrace.Exception(ex)
                ' Every other failure, including SqlException and command timeouts, reaches the
                ' caller as ApplicationException with the original as InnerException.
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataRow: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
            ' This is Nothing when no row matched, so callers must check it before use.
            Return drReturn
        End Using
    End Function


    ''' <summary>Returns an instance of <see cref="clsDtPosLoyaltyCardLogs">clsDtPosLoyaltyCardLogs</see> (a sub-class of <see cref="System.Data.DataTable">System.Data.DataTable</see>) that contains all the records from the database.</summary>
    ''' <param name="scConnection">Database connection to use.</param>
    ''' <returns>An instance of <see cref="clsDtPosLoyaltyCardLogs">clsDtPosLoyaltyCardLogs</see> containing the requested data.</returns>
    ''' <exception cref="System.ApplicationException">Thrown in the event of a database error.</exception>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDtPosLoyaltyCardLogs
        Using ptoTrace As New TraceObject
            ' It is assigned only inside Try. Every failure path throws, so the Return below never
            ' sees it unset.
            Dim dtTable As clsDtPosLoyaltyCardLogs
            Try
                Dim strSql As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs]"
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtTable = New clsDtPosLoyaltyCardLogs
                        ' With no WHERE clause, the whole table is loaded into memory in one call.
                        sdaAdapter.Fill(dtTable)
                    End Using
                End Using
            Catch ex As ThreadAbortException
                ptoTrace.Exception(ex)
                ' An abort is rethrown unchanged, as in GetDataRow.
                Throw
            Catch ex As Exception
                ptoTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataTable: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
            ' This is an empty table, not Nothing, when the table holds no rows.
            Return dtTable
        End Using
    End Function

    ''' <summary>Returns an instance of <see cref="clsDtPosLoyaltyCardLogs">clsDtPosLoyaltyCardLogs</see> (a sub-class of <see cref="System.Data.DataTable">System.Data.DataTable</see>) that contains all the records from the database.</summary>
    ''' <param name="strOrderBy">An SQL ORDER BY clause without the "ORDER BY" keywords.</param>
    ''' <param name="scConnection">Database connection to use.</param>
    ''' <returns>An instance of <see cref="clsDtPosLoyaltyCardLogs">clsDtPosLoyaltyCardLogs</see> containing the requested data.</returns>
    ''' <exception cref="System.ApplicationException">Thrown in the event of a database error.</exception>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDtPosLoyaltyCardLogs
        Using ptoTrace As New TraceObject
            Dim dtTable As clsDtPosLoyaltyCardLogs
            Try
                ' strOrderBy is appended verbatim after ORDER BY, so it must be a valid column
                ' list such as "[CardLogTimestamp] DESC".
                Dim strSql As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtTable = New clsDtPosLoyaltyCardLogs
                        sdaAdapter.Fill(dtTable)
                    End Using
                End Using
            Catch ex As ThreadAbortException
                ptoTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ptoTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataTable: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
            Return dtTable
        End Using
    End Function

    ''' <summary>Returns an instance of <see cref="clsDtPosLoyaltyCardLogs">clsDtPosLoyaltyCardLogs</see> (a sub-class of <see cref="System.Data.DataTable">System.Data.DataTable</see>) that contains the requested data based on one or more supplied parameters.</summary>
    ''' <param name="scConnection">Database connection to use.</param>
    ''' <param name="aspParams">One or more <see cref="System.Data.SqlClient.SqlParameter">SqlParameter</see> objects that define the criteria of the required records. If no parameters are specified, this method returns all records.</param>
    ''' <returns>An instance of <see cref="clsDtPosLoyaltyCardLogs">clsDtPosLoyaltyCardLogs</see> containing the requested data.</returns>
    ''' <exception cref="System.ApplicationException">Thrown in the event of a database error.</exception>
    ''' <example>This example illustrates obtaining a <see cref="clsDtPosLoyaltyCardLogs">clsDtPosLoyaltyCardLogs</see> object containing data from all records that match the specified parameters.
    ''' <code>Dim DtPosLoyaltyCardLogs As clsDtPosLoyaltyCardLogs
    ''' DtPosLoyaltyCardLogs = clsDbPosLoyaltyCardLogs.GetDataTable(Connection, New SqlParameter("@CustomerNumber", "Jones%"), New SqlParameter("@RecordModified", #1/1/2010#))</code>
    ''' This example will return all records whose CustomerNumber exactly matches "Jones%" and whose RecordModified date is exactly equal to 1-Jan-2010.
    ''' </example>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosLoyaltyCardLogs
        Using ptoTrace As New TraceObject
            Dim dtTable As clsDtPosLoyaltyCardLogs
            Try
                Dim strSql As String
                ' This holds one condition per parameter, in argument order.
                Dim asSql As New List(Of String)

                strSql = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs]"
                ' When no parameters are passed, the loop is skipped, no WHERE clause is added and
                ' every row is returned.
                For Each spParam As SqlParameter In aspParams
                    ' This throw happens inside Try, so the caller receives it wrapped again by
                    ' the general handler, with both messages joined.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The column name comes from the parameter name, so "@CardID" gives "[CardID]
                    ' = @CardID". Trim strips every leading and trailing "@", and the remaining
                    ' name must match a column of PosLoyaltyCardLogs exactly, or the query fails
                    ' at the server.
                    asSql.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Conditions are joined with AND only. Two parameters give "WHERE [CardID] =
                ' @CardID AND [SaleID] = @SaleID".
                If asSql.Count > 0 Then strSql &= " WHERE " & Join(asSql.ToArray, " AND ")

                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' A SqlParameter can belong to only one collection at a time, and the
                    ' command's collection is not cleared here. Passing the same parameter objects
                    ' to a second call therefore throws ArgumentException, so each call needs
                    ' fresh objects.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtTable = New clsDtPosLoyaltyCardLogs
                        sdaAdapter.Fill(dtTable)
                    End Using
                End Using
            Catch ex As ThreadAbortException
                ptoTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ptoTrace.Exception(ex)
                ' Parameter-name errors raised above also end up here, wrapped in this message.
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataTable: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
            Return dtTable
        End Using
    End Function

    ''' <summary>Returns an instance of <see cref="clsDtPosLoyaltyCardLogs">clsDtPosLoyaltyCardLogs</see> (a sub-class of <see cref="System.Data.DataTable">System.Data.DataTable</see>) that contains the requested data based on one or more supplied parameters and sorted in the specified order.</summary>
    ''' <param name="strOrderBy">An SQL ORDER BY clause without the "ORDER BY" keywords.</param>
    ''' <param name="scConnection">Database connection to use.</param>
    ''' <param name="aspParams">One or more <see cref="System.Data.SqlClient.SqlParameter">SqlParameter</see> objects that define the criteria of the required records. If no parameters are specified, this method returns all records.</param>
    ''' <returns>An instance of <see cref="clsDtPosLoyaltyCardLogs">clsDtPosLoyaltyCardLogs</see> containing the requested data.</returns>
    ''' <exception cref="System.ApplicationException">Thrown in the event of a database error.</exception>
    ''' <example>This example illustrates obtaining a <see cref="clsDtPosLoyaltyCardLogs">clsDtPosLoyaltyCardLogs</see> object containing data from all records that match the specified parameters.
    ''' <code>Dim DtPosLoyaltyCardLogs As clsDtPosLoyaltyCardLogs
    ''' DtPosLoyaltyCardLogs = clsDbPosLoyaltyCardLogs.GetDataTableSort("[CustomerNumber], [RecordModified] DESC", Connection, New SqlParameter("@CustomerNumber", "Jones%"), New SqlParameter("@RecordModified", #1/1/2010#))</code>
    ''' This example will return all records whose CustomerNumber exactly matches "Jones%" and whose RecordModified date is exactly equal to 1-Jan-2010.
    ''' </example>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosLoyaltyCardLogs
        Using ptoTrace As New TraceObject
            Dim dtTable As clsDtPosLoyaltyCardLogs
            Try
                Dim strSql As String
                Dim asSql As New List(Of String)

                strSql = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs]"
                ' The same rules apply as in GetDataTable: each parameter name, minus "@", must be
                ' a column name, and the parameters are attached to this command.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    asSql.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' The WHERE clause must be built before the ORDER BY is appended, because SQL
                ' requires that order.
                If asSql.Count > 0 Then strSql &= " WHERE " & Join(asSql.ToArray, " AND ")
                ' The sort text is appended verbatim, so an invalid strOrderBy makes the
                ' query fail.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' These parameter objects become owned by this command's collection and cannot
                    ' be passed to another call.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtTable = New clsDtPosLoyaltyCardLogs
                        sdaAdapter.Fill(dtTable)
                    End Using
                End Using
            Catch ex As ThreadAbortException
                ptoTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ptoTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataTable: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
            Return dtTable
        End Using
    End Function

    ''' <summary>Returns an instance of <see cref="clsDtPosLoyaltyCardLogs">clsDtPosLoyaltyCardLogs</see> (a sub-class of <see cref="System.Data.DataTable">System.Data.DataTable</see>) that contains the requested data based on one or more supplied parameters using the "LIKE" keyword on any string parameters.</summary>
    ''' <param name="scConnection">Database connection to use.</param>
    ''' <param name="aspParams">One or more <see cref="System.Data.SqlClient.SqlParameter">SqlParameter</see> objects that define the criteria of the required records. Any string parameters will be resolved using the "LIKE" keyword. If no parameters are specified, this method returns all records.</param>
    ''' <returns>An instance of <see cref="clsDtPosLoyaltyCardLogs">clsDtPosLoyaltyCardLogs</see> containing the requested data.</returns>
    ''' <exception cref="System.ApplicationException">Thrown in the event of a database error.</exception>
    ''' <example>This example illustrates obtaining a <see cref="clsDtPosLoyaltyCardLogs">clsDtPosLoyaltyCardLogs</see> object containing data from all records that have a CustomerNumber that starts with "Jones" and that were modified on 1-Jan-2010.
    ''' <code>Dim DtPosLoyaltyCardLogs As clsDtPosLoyaltyCardLogs
    ''' DtPosLoyaltyCardLogs = clsDbPosLoyaltyCardLogs.GetDataTableLike(Connection, New SqlParameter("@CustomerNumber", "Jones%"), New SqlParameter("@RecordModified", #1/1/2010#))</code>
    ''' This example will return all records whose CustomerNumber starts with "Jones" and whose RecordModified date is exactly equal to 1-Jan-2010.
    ''' </example>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosLoyaltyCardLogs
        Using ptoTrace As New TraceObject
            Dim dtTable As clsDtPosLoyaltyCardLogs
            Try
                Dim strSql As String
                Dim asSql As New List(Of String)

                strSql = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs]"
                ' With no parameters, no WHERE clause is added and every row is returned.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Only a value whose runtime type is String gets LIKE. A Guid, number, date,
                    ' DBNull or Nothing takes the "=" branch, so "@CardID" with a Guid still
                    ' matches exactly here.
                    If TypeOf spParam.Value Is String Then
                        ' With LIKE, "Jones%" matches text starting with "Jones". A value without
                        ' % or _ acts as an equality test, and any % or _ in a search value acts
                        ' as a wildcard.
                        asSql.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Non-string values keep exact equality, as in GetDataTable.
                        asSql.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' LIKE and "=" conditions are mixed freely and all joined with AND.
                If asSql.Count > 0 Then strSql &= " WHERE " & Join(asSql.ToArray, " AND ")

                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The parameters are attached to this command's collection, so the same
                    ' objects cannot be reused in another call.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtTable = New clsDtPosLoyaltyCardLogs
                        sdaAdapter.Fill(dtTable)
                    End Using
                End Using
            Catch ex As ThreadAbortException
                ptoTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ptoTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataTable: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
            Return dtTable
        End Using
    End Function

    ''' <summary>Returns an instance of <see cref="clsDtPosLoyaltyCardLogs">clsDtPosLoyaltyCardLogs</see> (a sub-class of <see cref="System.Data.DataTable">System.Data.DataTable</see>) that contains the requested data based on one or more supplied parameters using the "LIKE" keyword on any string parameters.</summary>
    ''' <param name="strOrderBy">An SQL ORDER BY clause without the "ORDER BY" keywords.</param>
    ''' <param name="scConnection">Database connection to use.</param>
    ''' <param name="aspParams">One or more <see cref="System.Data.SqlClient.SqlParameter">SqlParameter</see> objects that define the criteria of the required records. Any string parameters will be resolved using the "LIKE" keyword. If no parameters are specified, this method returns all records.</param>
    ''' <returns>An instance of <see cref="clsDtPosLoyaltyCardLogs">clsDtPosLoyaltyCardLogs</see> containing the requested data.</returns>
    ''' <exception cref="System.ApplicationException">Thrown in the event of a database error.</exception>
    ''' <example>This example illustrates obtaining a <see cref="clsDtPosLoyaltyCardLogs">clsDtPosLoyaltyCardLogs</see> object containing data from all records that have a CustomerNumber that starts with "Jones" and that were modified on 1-Jan-2010.
    ''' <code>Dim DtPosLoyaltyCardLogs As clsDtPosLoyaltyCardLogs
    ''' DtPosLoyaltyCardLogs = clsDbPosLoyaltyCardLogs.GetDataTableLikeSort("[CustomerNumber], [RecordModified] DESC", Connection, New SqlParameter("@CustomerNumber", "Jones%"), New SqlParameter("@RecordModified", #1/1/2010#))</code>
    ''' This example will return all records whose CustomerNumber starts with "Jones" and whose RecordModified date is exactly equal to 1-Jan-2010.
    ''' </example>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosLoyaltyCardLogs
        Using ptoTrace As New TraceObject
            Dim dtTable As clsDtPosLoyaltyCardLogs
            Try
                Dim strSql As String
                Dim asSql As New List(Of String)

                strSql = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs]"
                ' The column-name rule is the same as in GetDataTableLike: each parameter name
                ' without "@" must name a column.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The choice between LIKE and "=" depends on the value's runtime type, so only
                    ' String values are pattern-matched.
                    If TypeOf spParam.Value Is String Then
                        asSql.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        asSql.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' Conditions are joined with AND, and an empty parameter list leaves no WHERE
                ' clause.
                If asSql.Count > 0 Then strSql &= " WHERE " & Join(asSql.ToArray, " AND ")
                ' This is appended after the WHERE clause, as SQL requires. The sort text itself
                ' is used verbatim.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtTable = New clsDtPosLoyaltyCardLogs
                        sdaAdapter.Fill(dtTable)
                    End Using
                End Using
            Catch ex As ThreadAbortException
                ptoTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ptoTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataTable: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
            Return dtTable
        End Using
    End Function


    ''' <summary>Returns an instance of <see cref="clsDtPosLoyaltyCardLogs">clsDtPosLoyaltyCardLogs</see> (a sub-class of <see cref="System.Data.DataTable">System.Data.DataTable</see>) that contains the record with the specified primary key.</summary>
    ''' <param name="scConnection">Database connection to use.</param>
    ''' <param name="guidCardLogID">The required value for the primary key of the requested record.</param>
    ''' <returns>An instance of <see cref="clsDtPosLoyaltyCardLogs">clsDtPosLoyaltyCardLogs</see> containing the requested data.</returns>
    ''' <exception cref="System.ApplicationException">Thrown in the event of a database error.</exception>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal guidCardLogID As System.Guid) As clsDtPosLoyaltyCardLogs
        Using ptoTrace As New TraceObject
            Dim dtTable As clsDtPosLoyaltyCardLogs
            Try
                ' This is the same key query as GetDataRow, but the result stays a table holding
                ' zero or one row instead of becoming Nothing on no match.
                Dim strSql As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs] WHERE [CardLogID] = @CardLogID"
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The Guid is sent as uniqueidentifier, matching the key column type.
                    scCommand.Parameters.AddWithValue("@CardLogID", guidCardLogID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtTable = New clsDtPosLoyaltyCardLogs
                        sdaAdapter.Fill(dtTable)
                    End Using
                End Using
            Catch ex As ThreadAbortException
                ptoTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ptoTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataTable: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
            ' This is an empty table, not Nothing, when no row has the key.
            Return dtTable
        End Using
    End Function


    ''' <summary>Returns an instance of <see cref="clsDtPosLoyaltyCardLogs">clsDtPosLoyaltyCardLogs</see> (a sub-class of <see cref="System.Data.DataTable">System.Data.DataTable</see>) that contains the record with the specified primary key.</summary>
    ''' <param name="strOrderBy">An SQL ORDER BY clause without the "ORDER BY" keywords.</param>
    ''' <param name="scConnection">Database connection to use.</param>
    ''' <param name="guidCardLogID">The required value for the primary key of the requested record.</param>
    ''' <returns>An instance of <see cref="clsDtPosLoyaltyCardLogs">clsDtPosLoyaltyCardLogs</see> containing the requested data.</returns>
    ''' <exception cref="System.ApplicationException">Thrown in the event of a database error.</exception>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidCardLogID As System.Guid) As clsDtPosLoyaltyCardLogs
        Using ptoTrace As New TraceObject
            Dim dtTable As clsDtPosLoyaltyCardLogs
            Try
                ' The filter is on the primary key, so at most one row comes back and the ORDER BY
                ' cannot change the result. strOrderBy must still be valid SQL, or the query
                ' fails.
                Dim strSql As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs] WHERE [CardLogID] = @CardLogID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@CardLogID", guidCardLogID)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dtTable = New clsDtPosLoyaltyCardLogs
                        sdaAdapter.Fill(dtTable)
                    End Using
                End Using
            Catch ex As ThreadAbortException
                ptoTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ptoTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataTable: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
            Return dtTable
        End Using
    End Function


    ''' <summary>Returns an instance of <see cref="clsDsPosLoyaltyCardLogs">clsDsPosLoyaltyCardLogs</see> (a sub-class of <see cref="System.Data.DataSet">System.Data.DataSet</see>) that contains all the records from the database.</summary>
    ''' <param name="scConnection">Database connection to use.</param>
    ''' <returns>An instance of <see cref="clsDsPosLoyaltyCardLogs">clsDsPosLoyaltyCardLogs</see> containing the requested data.</returns>
    ''' <exception cref="System.ApplicationException">Thrown in the event of a database error.</exception>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection) As clsDsPosLoyaltyCardLogs
        Using ptoTrace As New TraceObject
            Dim dsDataSet As clsDsPosLoyaltyCardLogs
            Try
                ' This selects all columns of every row, with the same column list as the table
                ' methods.
                Dim strSql As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs]"
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dsDataSet = New clsDsPosLoyaltyCardLogs
                        ' Rows go into the data set's table named "PosLoyaltyCardLogs". Fill uses
                        ' an existing table of that name or creates one, so callers must read the
                        ' table by this name.
                        sdaAdapter.Fill(dsDataSet, "PosLoyaltyCardLogs")
                    End Using
                End Using
            Catch ex As ThreadAbortException
                ptoTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ptoTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataSet: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
            ' When the table holds no rows, this is a data set whose table is empty, not Nothing.
            Return dsDataSet
        End Using
    End Function

    ''' <summary>Returns an instance of <see cref="clsDsPosLoyaltyCardLogs">clsDsPosLoyaltyCardLogs</see> (a sub-class of <see cref="System.Data.DataSet">System.Data.DataSet</see>) that contains all the records from the database.</summary>
    ''' <param name="strOrderBy">An SQL ORDER BY clause without the "ORDER BY" keywords.</param>
    ''' <param name="scConnection">Database connection to use.</param>
    ''' <returns>An instance of <see cref="clsDsPosLoyaltyCardLogs">clsDsPosLoyaltyCardLogs</see> containing the requested data.</returns>
    ''' <exception cref="System.ApplicationException">Thrown in the event of a database error.</exception>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDsPosLoyaltyCardLogs
        Using ptoTrace As New TraceObject
            Dim dsDataSet As clsDsPosLoyaltyCardLogs
            Try
                ' The sort text is appended verbatim, so an invalid strOrderBy makes Fill
                ' fail with an ApplicationException.
                Dim strSql As String = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dsDataSet = New clsDsPosLoyaltyCardLogs
                        ' The table name must match the one GetDataSet uses, so callers can read
                        ' either result the same way.
                        sdaAdapter.Fill(dsDataSet, "PosLoyaltyCardLogs")
                    End Using
                End Using
            Catch ex As ThreadAbortException
                ptoTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ptoTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataSet: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
            Return dsDataSet
        End Using
    End Function

    ''' <summary>Returns an instance of <see cref="clsDsPosLoyaltyCardLogs">clsDsPosLoyaltyCardLogs</see> (a sub-class of <see cref="System.Data.DataSet">System.Data.DataSet</see>) that contains the requested data based on one or more supplied parameters.</summary>
    ''' <param name="scConnection">Database connection to use.</param>
    ''' <param name="aspParams">One or more <see cref="System.Data.SqlClient.SqlParameter">SqlParameter</see> objects that define the criteria of the required records. If no parameters are specified, this method returns all records.</param>
    ''' <returns>An instance of <see cref="clsDsPosLoyaltyCardLogs">clsDsPosLoyaltyCardLogs</see> containing the requested data.</returns>
    ''' <exception cref="System.ApplicationException">Thrown in the event of a database error.</exception>
    ''' <example>This example illustrates obtaining a <see cref="clsDsPosLoyaltyCardLogs">clsDsPosLoyaltyCardLogs</see> object containing data from all records that match the specified parameters.
    ''' <code>Dim dsPosLoyaltyCardLogs As clsDsPosLoyaltyCardLogs
    ''' dsPosLoyaltyCardLogs = clsDbPosLoyaltyCardLogs.GetDataSet(Connection, New SqlParameter("@CustomerNumber", "Jones%"), New SqlParameter("@RecordModified", #1/1/2010#))</code>
    ''' This example will return all records whose CustomerNumber exactly matches "Jones%" and whose RecordModified date is exactly equal to 1-Jan-2010.
    ''' </example>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyCardLogs
        Using ptoTrace As New TraceObject
            Dim dsDataSet As clsDsPosLoyaltyCardLogs
            Try
                Dim strSql As String
                Dim asSql As New List(Of String)

                strSql = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs]"
                For Each spParam As SqlParameter In aspParams
                    ' Like every failure inside Try, this throw is wrapped again by the general
                    ' handler.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' "@CardID" becomes "[CardID] = @CardID". The comparison is exact, so a string
                    ' like "Jones%" matches only that literal text.
                    asSql.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters there is no WHERE clause, and every row is returned.
                If asSql.Count > 0 Then strSql &= " WHERE " & Join(asSql.ToArray, " AND ")

                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The caller's parameter objects are attached here and cannot be added to
                    ' another command's collection afterward.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dsDataSet = New clsDsPosLoyaltyCardLogs
                        ' The result fills the data set table named "PosLoyaltyCardLogs", as in
                        ' the other data set methods.
                        sdaAdapter.Fill(dsDataSet, "PosLoyaltyCardLogs")
                    End Using
                End Using
            Catch ex As ThreadAbortException
                ptoTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ptoTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataSet: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
            Return dsDataSet
        End Using
    End Function

    ''' <summary>Returns an instance of <see cref="clsDsPosLoyaltyCardLogs">clsDsPosLoyaltyCardLogs</see> (a sub-class of <see cref="System.Data.DataSet">System.Data.DataSet</see>) that contains the requested data based on one or more supplied parameters and sorted in the specified order.</summary>
    ''' <param name="strOrderBy">An SQL ORDER BY clause without the "ORDER BY" keywords.</param>
    ''' <param name="scConnection">Database connection to use.</param>
    ''' <param name="aspParams">One or more <see cref="System.Data.SqlClient.SqlParameter">SqlParameter</see> objects that define the criteria of the required records. If no parameters are specified, this method returns all records.</param>
    ''' <returns>An instance of <see cref="clsDsPosLoyaltyCardLogs">clsDsPosLoyaltyCardLogs</see> containing the requested data.</returns>
    ''' <exception cref="System.ApplicationException">Thrown in the event of a database error.</exception>
    ''' <example>This example illustrates obtaining a <see cref="clsDsPosLoyaltyCardLogs">clsDsPosLoyaltyCardLogs</see> object containing data from all records that match the specified parameters.
    ''' <code>Dim dsPosLoyaltyCardLogs As clsDsPosLoyaltyCardLogs
    ''' dsPosLoyaltyCardLogs = clsDbPosLoyaltyCardLogs.GetDataSetSort("[CustomerNumber], [RecordModified] DESC", Connection, New SqlParameter("@CustomerNumber", "Jones%"), New SqlParameter("@RecordModified", #1/1/2010#))</code>
    ''' This example will return all records whose CustomerNumber exactly matches "Jones%" and whose RecordModified date is exactly equal to 1-Jan-2010.
    ''' </example>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosLoyaltyCardLogs
        Using ptoTrace As New TraceObject
            Dim dsDataSet As clsDsPosLoyaltyCardLogs
            Try
                Dim strSql As String
                Dim asSql As New List(Of String)

                strSql = "SELECT [CardLogID], [CardID], [CardLogTimestamp], [SaleID], [CardLogDollarsEarned], [CardLogPointsEarned], [CardLogDollarsRedeemed], [CardLogPointsRedeemed] FROM [PosLoyaltyCardLogs]"
                For Each spParam As SqlParameter In aspParams
                    ' The parameter name, minus "@", must be a column name of PosLoyaltyCardLogs.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    asSql.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' Conditions are joined with AND, in argument order.
                If asSql.Count > 0 Then strSql &= " WHERE " & Join(asSql.ToArray, " AND ")
                ' This must follow the WHERE clause. strOrderBy is used verbatim.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The parameter objects become owned by this command's collection, so fresh
                    ' objects are needed for each call.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        dsDataSet = New clsDsPosLoyaltyCardLogs
                        ' The result fills the data set table named "PosLoyaltyCardLogs", as in
                        ' the other data set methods.
                        sdaAdapter.Fill(dsDataSet, "PosLoyaltyCardLogs")
                    End Using
                End Using
            Catch ex As ThreadAbortException
                ptoTrace.Exception(ex)
                Throw
            Catch ex As Exception
                ptoTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyCardLogs.GetDataSet: Error retrieving data from table ""PosLoyaltyCardLogs"": " & ex.Message, ex)
            End Try
            Return dsDataSet
        End Using
    End Function

End Class

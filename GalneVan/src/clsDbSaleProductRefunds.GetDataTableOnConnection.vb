' Reads rows of table SaleProductRefunds into typed datasets, typed tables or single typed rows,
' and every function selects the same four columns. GetRecord and GetRecordLike open and close
' their own connection from g_strConnectionString. GetDataRow, GetDataTable and their Like and
' Sort variants run on a connection the caller supplies and leave it open. Filters are built from
' SqlParameter names: each name without its '@' becomes the column it is compared with, and the
' values travel as parameters, never as SQL text. Sort clauses pass through CheckOrderBy, and each
' function logs exceptions to a TraceObject before rethrowing them.
Partial Public NotInheritable Class clsDbSaleProductRefunds

    ' Returns a typed dataset holding the record of table "SaleProductRefunds" whose primary key matches intSaleProductRefundID.
    ' The function opens and closes its own connection.
    Friend Shared Function GetRecord(ByVal intSaleProductRefundID As Integer) As clsDsSaleProductRefunds
        ' The trace object lives for the whole call, and both catch blocks hand it the exception
        ' before it leaves the function.
        Using clsTrace = New TraceObject()
            Try
                ' The key is filtered in SQL, so the dataset holds one row when the key exists and
                ' none when it does not. Nothing is returned in either case.
                Dim strSQL As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds] WHERE [SaleProductRefundID] = @SaleProductRefundID"

                ' The Using block disposes the connection on every path, including the early
                ' Return further down and any exception.
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                        ' The timeout is in seconds, so a query that runs longer than a minute
                        ' raises a SqlException, which the general catch then wraps.
                        scCommand.CommandTimeout = 60

                        ' AddWithValue infers the SQL type from the Integer argument, so the key
                        ' is sent as an int parameter.
                        scCommand.Parameters.AddWithValue("@SaleProductRefundID", intSaleProductRefundID)

                        Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            Dim dsDataset As New clsDsSaleProductRefunds()

                            ' Passing the table name makes Fill load the typed dataset's
                            ' SaleProductRefunds table rather than create a new table named
                            ' "Table".
                            sdaDataAdapter.Fill(dsDataset, "SaleProductRefunds")

                            ' Returning from inside the Using blocks still disposes the adapter,
                            ' the command and the connection, in that order, before the caller
                            ' receives the dataset.
                            Return dsDataset
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' A ThreadAbortException is logged and rethrown as it is, so callers see the abort
                ' itself rather than a wrapped ApplicationException.
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                ' Every other failure is wrapped, and the original exception is kept as
                ' InnerException. Its message is appended, so callers can catch a single type and
                ' still see the database error.
                Throw New ApplicationException("clsDbSaleProductRefunds.GetRecord: Error retrieving data from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' Returns a typed dataset holding the records of table "SaleProductRefunds" that match the sql parameters.
    ' The name of each parameter (without the leading '@') is the column it is compared to, for example "@SaleID"
    ' gives the condition [SaleID] = @SaleID. The conditions are joined with AND. Without parameters all records are returned.
    ' The function opens and closes its own connection.
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSaleProductRefunds
        Using clsTrace = New TraceObject()
            Try
                ' Each entry becomes one condition of the WHERE clause, in the order the
                ' parameters were passed.
                Dim arlWhereColumns As New List(Of String)
                Dim strSQL As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

                ' Every parameter is checked and turned into a condition before any connection is
                ' opened, so a badly named parameter fails without touching the database.
                For Each sprParam As SqlClient.SqlParameter In aspParams
                    ' The name doubles as the column name and the placeholder, so a name without
                    ' '@' could not serve as the SQL placeholder. It is rejected and then wrapped
                    ' by the catch below.
                    If Not sprParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprParam.ParameterName)
                    End If

                    ' Trim removes '@' from both ends of the name. For example, "@SaleID" yields
                    ' the condition "[SaleID] = @SaleID".
                    arlWhereColumns.Add("[" & sprParam.ParameterName.Trim("@") & "] = " & sprParam.ParameterName)
                Next

                ' With no parameters the list is empty and no WHERE is added, so the query returns
                ' the whole table.
                If arlWhereColumns.Count > 0 Then
                    ' Two parameters, "@SaleID" and "@SaleProductID", give "WHERE [SaleID] =
                    ' @SaleID AND [SaleProductID] = @SaleProductID".
                    strSQL &= " WHERE " & Join(arlWhereColumns.ToArray(), " AND ")
                End If
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    scConnection.Open()
                    Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The caller's own SqlParameter objects are added to this command. A
                        ' parameter still held by another command's collection makes AddRange
                        ' throw an ArgumentException.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            Dim dsDataset As New clsDsSaleProductRefunds
                            ' Rows that match none of the conditions are simply absent, so an
                            ' empty result is an empty typed table, not Nothing.
                            sdaDataAdapter.Fill(dsDataset, "SaleProductRefunds")
                            Return dsDataset
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                ' The wrapped message carries the table name and the inner error text, while the
                ' inner exception keeps the stack trace.
                Throw New ApplicationException("clsDbSaleProductRefunds.GetRecord: Error retrieving data from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ' Like GetRecord, but a parameter whose value is a string is compared with LIKE, for example [RefundReason] LIKE @RefundReason;
    ' other parameters are compared with =.
    ' The function opens and closes its own connection.
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSaleProductRefunds
        Using clsTrace = New TraceObject()
            Try
                Dim arlWhereColumns As New List(Of String)
                Dim strSQL As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

                ' The same name checks as in GetRecord run first, so a name without '@' throws
                ' before the connection is opened.
                For Each sprParam As SqlClient.SqlParameter In aspParams
                    If Not sprParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprParam.ParameterName)
                    End If
                    ' Only String values switch to LIKE, so wildcards in the value take effect.
                    ' For example, "@RefundReason" with value "Damag%" matches every reason that
                    ' starts with "Damag".
                    If TypeOf sprParam.Value Is String Then
                        arlWhereColumns.Add("[" & sprParam.ParameterName.Trim("@") & "] LIKE " & sprParam.ParameterName)
                    Else
                        ' Numbers, dates and DBNull.Value are not String, so they fall back to
                        ' equality. A DBNull value therefore produces "= NULL", never "IS NULL".
                        arlWhereColumns.Add("[" & sprParam.ParameterName.Trim("@") & "] = " & sprParam.ParameterName)
                    End If
                Next

                If arlWhereColumns.Count > 0 Then
                    ' String and non-string conditions are mixed freely in the AND chain, for
                    ' example "[SaleID] = @SaleID AND [RefundReason] LIKE @RefundReason".
                    strSQL &= " WHERE " & Join(arlWhereColumns.ToArray, " AND ")
                End If
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    scConnection.Open()
                    Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The parameters reach the server with their own values, so a LIKE pattern
                        ' is sent as data and the wildcards are read by SQL Server.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            Dim dsDataset As New clsDsSaleProductRefunds
                            sdaDataAdapter.Fill(dsDataset, "SaleProductRefunds")
                            ' The dataset is returned after Fill and the connection is disposed on
                            ' the way out of the Using blocks.
                            Return dsDataset
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.GetRecord: Error retrieving data from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ' Returns the first row of table "SaleProductRefunds", or Nothing if the table is empty.
    ' Its argument must be an open connection you manage yourself.
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection) As clsDrSaleProductRefunds
        Using clsTrace = New TraceObject()
            Try
                ' The row stays Nothing unless Fill loads at least one row, which gives the
                ' empty-table result.
                Dim drRow As clsDrSaleProductRefunds = Nothing
                Dim strSQL As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

                ' The command runs on the caller's connection, which this function neither opens
                ' nor closes. The caller also controls any transaction on it.
                Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        Using dtTable As New clsDtSaleProductRefunds()

                            ' No table name is needed here because Fill loads the typed table
                            ' object directly.
                            sdaDataAdapter.Fill(dtTable)

                            ' Without a WHERE clause, the row picked is the first one the server
                            ' returns. SQL Server gives no fixed order unless ORDER BY is used.
                            If dtTable.Rows.Count > 0 Then
                                drRow = dtTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using


                ' The returned row still belongs to the table filled above, so its columns can be
                ' read through the typed row.
                Return drRow

            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                ' Errors from a closed or broken connection also end up here, wrapped the same way
                ' as query errors.
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataRow: Error retrieving data from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' Returns the first row of table "SaleProductRefunds" that matches the sql parameters, or Nothing if none matches.
    ' The name of each parameter (without the leading '@') is the column it is compared to with =; the conditions are joined with AND.
    ' Its first argument must be an open connection you manage yourself.
    Friend Shared Function GetDataRow(
ByVal scConnection As SqlClient.SqlConnection,
ByVal ParamArray aspParams() As SqlClient.SqlParameter
) As clsDrSaleProductRefunds
        Using clsTrace = New TraceObject()
            Try
                ' The result stays Nothing when no row satisfies all the conditions.
                Dim drRow As clsDrSaleProductRefunds = Nothing
                Dim arlWhereColumns As New List(Of String)
                Dim strSQL As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

                For Each sprParam As SqlClient.SqlParameter In aspParams
                    If Not sprParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprParam.ParameterName)
                    End If
                    ' Equality is used for every parameter in this overload, string values
                    ' included, so "%" in a value is matched literally.
                    arlWhereColumns.Add("[" & sprParam.ParameterName.Trim("@") & "] = " & sprParam.ParameterName)
                Next

                If arlWhereColumns.Count > 0 Then
                    ' When no parameters are passed, this overload behaves like the one without
                    ' parameters and takes the first row of the whole table.
                    strSQL &= " WHERE " & Join(arlWhereColumns.ToArray(), " AND ")
                End If

                Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The parameters must be added before Fill runs the command, because each
                    ' placeholder in the WHERE text needs a matching parameter.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Using dtTable As New clsDtSaleProductRefunds()

                            sdaDataAdapter.Fill(dtTable)

                            If dtTable.Rows.Count > 0 Then
                                ' Only the first matching row is kept, even when several rows
                                ' match. Any others are dropped with the table.
                                drRow = dtTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using


                Return drRow

            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataRow: Error retrieving data from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' Like GetDataRow with parameters, but a parameter whose value is a string is compared with LIKE;
    ' other parameters are compared with =.
    ' Its first argument must be an open connection you manage yourself.
    Friend Shared Function GetDataRowLike(
    ByVal scConnection As SqlClient.SqlConnection,
    ByVal ParamArray aspParams() As SqlClient.SqlParameter
) As clsDrSaleProductRefunds
        Using clsTrace = New TraceObject()
            Try
                Dim drRow As clsDrSaleProductRefunds = Nothing
                Dim arlWhereColumns As New List(Of String)
                Dim strSQL As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

                For Each sprParam As SqlClient.SqlParameter In aspParams
                    If Not sprParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprParam.ParameterName)
                    End If
                    ' The same LIKE rule as in GetRecordLike applies: a value of type String is
                    ' compared as a pattern.
                    If TypeOf sprParam.Value Is String Then
                        arlWhereColumns.Add("[" & sprParam.ParameterName.Trim("@") & "] LIKE " & sprParam.ParameterName)
                    Else
                        ' Non-string values, such as an Integer SaleID, keep exact equality.
                        arlWhereColumns.Add("[" & sprParam.ParameterName.Trim("@") & "] = " & sprParam.ParameterName)
                    End If
                Next

                If arlWhereColumns.Count > 0 Then
                    strSQL &= " WHERE " & Join(arlWhereColumns.ToArray(), " AND ")
                End If

                Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The LIKE and equality conditions share one parameter collection, keyed by
                    ' the same names used in the WHERE text.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Using dtTable As New clsDtSaleProductRefunds()

                            sdaDataAdapter.Fill(dtTable)

                            If dtTable.Rows.Count > 0 Then
                                ' With a LIKE pattern several rows can match easily, and the first
                                ' one returned by the server is the one kept.
                                drRow = dtTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using


                Return drRow

            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataRow: Error retrieving data from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' Returns the row of table "SaleProductRefunds" whose primary key matches intSaleProductRefundID, or Nothing if there is none.
    ' Its first argument must be an open connection you manage yourself.
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal intSaleProductRefundID As Integer) As clsDrSaleProductRefunds
        Using clsTrace = New TraceObject()
            Try
                Dim drRow As clsDrSaleProductRefunds = Nothing
                ' The primary key allows at most one row to match, so taking the first row below
                ' loses nothing.
                Dim strSQL As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds] WHERE [SaleProductRefundID] = @SaleProductRefundID"

                Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    ' The key is bound as a parameter, so the query text is the same for every
                    ' key.
                    scCommand.Parameters.AddWithValue("@SaleProductRefundID", intSaleProductRefundID)

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Using dtTable As New clsDtSaleProductRefunds()

                            sdaDataAdapter.Fill(dtTable)

                            If dtTable.Rows.Count > 0 Then
                                ' A key with no record leaves drRow as Nothing, so callers must
                                ' check for Nothing before reading the row.
                                drRow = dtTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using


                Return drRow

            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataRow: Error retrieving data from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' Returns all rows of table "SaleProductRefunds".
    ' Its argument must be an open connection you manage yourself.
    Friend Shared Function GetDataTable(
ByVal scConnection As SqlClient.SqlConnection
) As clsDtSaleProductRefunds
        Using clsTrace = New TraceObject()
            Try
                ' The table is assigned inside the Using block and is only returned after Fill has
                ' succeeded.
                Dim dtTable As clsDtSaleProductRefunds

                Dim strSQL As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

                Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        dtTable = New clsDtSaleProductRefunds()

                        ' Every column of every row is loaded into memory, so the cost grows with
                        ' the size of the table.
                        sdaDataAdapter.Fill(dtTable)

                    End Using
                End Using

                ' An empty database table gives an empty typed table here, not Nothing.
                Return dtTable

            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataTable: Error retrieving data from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ' Returns all rows of table "SaleProductRefunds" sorted by strOrderBy, for example "[SaleID] DESC".
    ' Its second argument must be an open connection you manage yourself.
    Friend Shared Function GetDataTableSort(
    ByVal strOrderBy As String,
    ByVal scConnection As SqlClient.SqlConnection
) As clsDtSaleProductRefunds
        Using clsTrace = New TraceObject()
            Try
                Dim dtTable As clsDtSaleProductRefunds

                ' CheckOrderBy runs while the SQL text is being built, so an invalid clause throws
                ' before the command is created. A valid clause such as "[SaleID] DESC" is
                ' appended unchanged.
                Dim strSQL As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds] ORDER BY " & CheckOrderBy(strOrderBy)

                Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        dtTable = New clsDtSaleProductRefunds()

                        ' The rows arrive in the order the server sorts them, and Fill keeps that
                        ' order in the table.
                        sdaDataAdapter.Fill(dtTable)

                    End Using
                End Using

                Return dtTable

            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                ' A rejected sort clause also ends up here, and its "Invalid sort order" message
                ' appears inside the wrapped message.
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataTable: Error retrieving data from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ' Returns the rows of table "SaleProductRefunds" that match the sql parameters.
    ' The name of each parameter (without the leading '@') is the column it is compared to with =; the conditions are joined with AND.
    ' Its first argument must be an open connection you manage yourself.
    Friend Shared Function GetDataTable(
    ByVal scConnection As SqlClient.SqlConnection,
    ByVal ParamArray aspParams() As SqlClient.SqlParameter
) As clsDtSaleProductRefunds
        Using clsTrace = New TraceObject()
            Try
                Dim dtTable As clsDtSaleProductRefunds
                Dim arlWhereColumns As New List(Of String)
                Dim strSQL As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

                ' The parameter names are checked and turned into equality conditions in the order
                ' they were passed.
                For Each sprParam As SqlClient.SqlParameter In aspParams
                    If Not sprParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprParam.ParameterName)
                    End If
                    arlWhereColumns.Add("[" & sprParam.ParameterName.Trim("@") & "] = " & sprParam.ParameterName)
                Next

                If arlWhereColumns.Count > 0 Then
                    ' No parameters means no WHERE, so the result is the whole table.
                    strSQL &= " WHERE " & Join(arlWhereColumns.ToArray(), " AND ")
                End If

                Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        dtTable = New clsDtSaleProductRefunds()

                        ' A filter that matches nothing leaves the typed table empty.
                        sdaDataAdapter.Fill(dtTable)

                    End Using
                End Using

                Return dtTable

            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataTable: Error retrieving data from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ' Like GetDataTable with parameters, with the rows sorted by strOrderBy.
    ' Its second argument must be an open connection you manage yourself.
    Friend Shared Function GetDataTableSort(
    ByVal strOrderBy As String,
    ByVal scConnection As SqlClient.SqlConnection,
    ByVal ParamArray aspParams() As SqlClient.SqlParameter
) As clsDtSaleProductRefunds
        Using clsTrace = New TraceObject()
            Try
                Dim dtTable As clsDtSaleProductRefunds
                Dim arlWhereColumns As New List(Of String)
                Dim strSQL As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

                For Each sprParam As SqlClient.SqlParameter In aspParams
                    If Not sprParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprParam.ParameterName)
                    End If
                    ' Conditions use equality only, so string values are matched exactly, as in
                    ' GetDataTable.
                    arlWhereColumns.Add("[" & sprParam.ParameterName.Trim("@") & "] = " & sprParam.ParameterName)
                Next

                If arlWhereColumns.Count > 0 Then
                    strSQL &= " WHERE " & Join(arlWhereColumns.ToArray(), " AND ")
                End If
                ' ORDER BY is appended after the WHERE clause because SQL Server requires that
                ' order. The clause is checked after the filter has been built.
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The parameters belong to the WHERE clause only, and the sort clause needs
                    ' none.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        dtTable = New clsDtSaleProductRefunds()

                        sdaDataAdapter.Fill(dtTable)

                    End Using
                End Using

                Return dtTable

            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataTable: Error retrieving data from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ' Like GetDataTable with parameters, but a parameter whose value is a string is compared with LIKE;
    ' other parameters are compared with =.
    ' Its first argument must be an open connection you manage yourself.
    Friend Shared Function GetDataTableLike(
    ByVal scConnection As SqlClient.SqlConnection,
    ByVal ParamArray aspParams() As SqlClient.SqlParameter
) As clsDtSaleProductRefunds
        Using clsTrace = New TraceObject()
            Try
                Dim dtTable As clsDtSaleProductRefunds
                Dim arlWhereColumns As New List(Of String)
                Dim strSQL As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

                For Each sprParam As SqlClient.SqlParameter In aspParams
                    If Not sprParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprParam.ParameterName)
                    End If
                    ' A String value becomes a LIKE pattern, so a value without wildcards still
                    ' acts as an exact match apart from LIKE's own rules.
                    If TypeOf sprParam.Value Is String Then
                        arlWhereColumns.Add("[" & sprParam.ParameterName.Trim("@") & "] LIKE " & sprParam.ParameterName)
                    Else
                        arlWhereColumns.Add("[" & sprParam.ParameterName.Trim("@") & "] = " & sprParam.ParameterName)
                    End If
                Next

                If arlWhereColumns.Count > 0 Then
                    strSQL &= " WHERE " & Join(arlWhereColumns.ToArray, " AND ")
                End If

                Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' Every parameter passed is added, including those compared with LIKE, so each
                    ' placeholder has a value.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        dtTable = New clsDtSaleProductRefunds()

                        ' Rows matching all the conditions are loaded, and their order is left to
                        ' the server because there is no sort.
                        sdaDataAdapter.Fill(dtTable)

                    End Using
                End Using

                Return dtTable

            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataTable: Error retrieving data from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ' Like GetDataTableLike, with the rows sorted by strOrderBy.
    ' Its second argument must be an open connection you manage yourself.
    Friend Shared Function GetDataTableLikeSort(
    ByVal strOrderBy As String,
    ByVal scConnection As SqlClient.SqlConnection,
    ByVal ParamArray aspParams() As SqlClient.SqlParameter
) As clsDtSaleProductRefunds
        Using clsTrace = New TraceObject()
            Try
                Dim dtTable As clsDtSaleProductRefunds
                Dim arlWhereColumns As New List(Of String)
                Dim strSQL As String = "SELECT [SaleProductRefundID], [SaleID], [SaleProductID], [RefundReason] FROM [SaleProductRefunds]"

                For Each sprParam As SqlClient.SqlParameter In aspParams
                    If Not sprParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sprParam.ParameterName)
                    End If
                    ' The split between LIKE and equality is the same as in GetDataTableLike, so
                    ' the two functions filter identically.
                    If TypeOf sprParam.Value Is String Then
                        arlWhereColumns.Add("[" & sprParam.ParameterName.Trim("@") & "] LIKE " & sprParam.ParameterName)
                    Else
                        arlWhereColumns.Add("[" & sprParam.ParameterName.Trim("@") & "] = " & sprParam.ParameterName)
                    End If
                Next

                If arlWhereColumns.Count > 0 Then
                    strSQL &= " WHERE " & Join(arlWhereColumns.ToArray, " AND ")
                End If
                ' The checked sort clause follows the WHERE clause. For example, "[SaleID]" with a
                ' filter on "@RefundReason" gives "... WHERE [RefundReason] LIKE @RefundReason
                ' ORDER BY [SaleID]".
                strSQL &= " ORDER BY " & CheckOrderBy(strOrderBy)

                Using scCommand As SqlClient.SqlCommand = New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        dtTable = New clsDtSaleProductRefunds()

                        sdaDataAdapter.Fill(dtTable)

                    End Using
                End Using

                ' The returned table holds the filtered rows in the order given by the sort
                ' clause.
                Return dtTable

            Catch ex As Threading.ThreadAbortException
                clsTrace.Exception(ex)
                Throw
            Catch ex As Exception
                clsTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleProductRefunds.GetDataTable: Error retrieving data from table ""SaleProductRefunds"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ' Accepts a sort clause only if each comma separated term is a column of the table, optionally followed by ASC or DESC.
    Private Shared Function CheckOrderBy(ByVal strOrderBy As String) As String
        ' These are the only column names accepted in a sort term, and they are compared without
        ' regard to case.
        Dim astrColumns() As String = {"SaleProductRefundID", "SaleID", "SaleProductID", "RefundReason"}

        ' Each term separated by a comma is checked alone. An empty or Nothing clause yields a
        ' single empty term, which fails the check below.
        For Each strTerm As String In Split(strOrderBy, ",")
            ' Splitting on spaces and tabs while dropping empty entries lets extra whitespace
            ' pass. For example, "  SaleID   DESC " gives the words "SaleID" and "DESC".
            Dim astrWords() As String = strTerm.Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            ' A term is valid only with one word, or with two words whose second is ASC or DESC in
            ' any case. "SaleID DESC NULLS" or an empty term fails at this point.
            Dim blnValid As Boolean = astrWords.Length = 1 OrElse (astrWords.Length = 2 AndAlso (String.Equals(astrWords(1), "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(astrWords(1), "DESC", StringComparison.OrdinalIgnoreCase)))

            If blnValid Then
                ' One leading and one trailing bracket are removed, so "[SaleID]" and "SaleID"
                ' both reduce to the column name compared below.
                Dim strColumn As String = astrWords(0).TrimStart("["c).TrimEnd("]"c)
                ' For example, "[saleid] asc" passes, because both the column and the direction
                ' are compared case-insensitively, while "[Amount]" fails.
                blnValid = astrColumns.Any(Function(strName) String.Equals(strName, strColumn, StringComparison.OrdinalIgnoreCase))
            End If

            If Not blnValid Then
                ' The whole clause is reported, not just the failing term, and the calling
                ' function wraps this in its own ApplicationException.
                Throw New ApplicationException("Invalid sort order: " & strOrderBy)
            End If
        Next

        ' The caller's original text is returned, brackets and spacing included. For example,
        ' "[SaleID] DESC, RefundReason" is appended to the query exactly as given.
        Return strOrderBy
    End Function

End Class

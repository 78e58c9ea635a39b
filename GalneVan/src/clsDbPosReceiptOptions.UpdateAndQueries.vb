' Reads and updates rows of the PosReceiptOptions table, whose rows are addressed by ReceiptName
' together with ReceiptOptionName and carry ReceiptOptionSortOrder and ReceiptOptionValue. The two
' Update overloads run on an open connection and optional transaction supplied by the caller,
' while every query opens and closes its own connection from g_strConnectionString. The
' variable-filter methods turn each SqlParameter name into a bracketed column condition, so
' parameter names must also be column names, and the Sort variants paste caller text after ORDER
' BY. GetDataRow variants fill a clsDtPosReceiptOptions and keep only its first row, returning
' Nothing when nothing matches, while GetDataTable variants hand the whole filled table back.
' Every method logs failures through a modPerformance.TraceObject and rethrows them wrapped in an
' ApplicationException, except thread aborts, which pass through unchanged.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosReceiptOptions

    ''' <summary>
    ''' Update a row in the table.
    ''' </summary>
    ''' <param name="scConnection">The open SqlConnection to use.</param>
    ''' <param name="stTransaction">The transaction wrapper to use, or Nothing if SqlTransaction not used.</param>
    ''' <param name="drRow">The clsDrPosReceiptOptions row to use.</param>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrPosReceiptOptions)

        ' The trace object encloses the Try, so both exception handlers below can still log
        ' through it before it is disposed.
        Using clsTrace As New modPerformance.TraceObject

            Try

                ' Only the two non-key columns are set; the key columns appear only in the WHERE
                ' clause, so this overload can never change a row's key.
                Dim strSql As String = _
                    "UPDATE [PosReceiptOptions] " & _
                    "SET [ReceiptOptionSortOrder] = @ReceiptOptionSortOrder, " & _
                    "[ReceiptOptionValue] = @ReceiptOptionValue " & _
                    "WHERE [ReceiptName] = @ReceiptName " & _
                    "AND [ReceiptOptionName] = @ReceiptOptionName"

                ' Passing stTransaction enlists the command in the caller's transaction, and
                ' Nothing runs it outside one. The connection must already be open, since this
                ' method neither opens nor closes it.
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    ' Timeout is in seconds; each command in this class uses 60.
                    scCommand.CommandTimeout = 60

                    ' Values are read from the row through the column-name constants, with
                    ' explicit VarChar, Int and Bit types rather than types inferred from the row
                    ' values; a DBNull in the row is sent as SQL NULL.
                    scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = drRow.Item(clsDbPosReceiptOptions.FieldNameReceiptName)
                    scCommand.Parameters.Add("@ReceiptOptionName", SqlDbType.VarChar).Value = drRow.Item(clsDbPosReceiptOptions.FieldNameReceiptOptionName)
                    scCommand.Parameters.Add("@ReceiptOptionSortOrder", SqlDbType.Int).Value = drRow.Item(clsDbPosReceiptOptions.FieldNameReceiptOptionSortOrder)
                    scCommand.Parameters.Add("@ReceiptOptionValue", SqlDbType.Bit).Value = drRow.Item(clsDbPosReceiptOptions.FieldNameReceiptOptionValue)

                    ' The affected-row count is not checked, so a key that matches no row leaves
                    ' the table unchanged and raises no error.
                    scCommand.ExecuteNonQuery()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException

                ' Caught ahead of the general handler so a thread abort is logged and rethrown as
                ' is, rather than being wrapped in an ApplicationException.
                clsTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                Dim exThrow As Exception

                ' Logged first, then rethrown below as an ApplicationException naming this method
                ' and the table, with the original kept as InnerException.
                clsTrace.Exception(ex)

                exThrow = New System.ApplicationException("clsDbPosReceiptOptions.Update: " & _
                        "Error updating record" & _
                        " in table ""PosReceiptOptions""" & _
                        ": " & ex.Message, ex)
                Throw exThrow

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Update a row in the table.
    ''' </summary>
    ''' <param name="scConnection">The open SqlConnection to use.</param>
    ''' <param name="stTransaction">The transaction wrapper to use, or Nothing if SqlTransaction not used.</param>
    ''' <param name="strReceiptName">Parameter used to update data.</param>
    ''' <param name="strReceiptOptionName">Parameter used to update data.</param>
    ''' <param name="aspParams">Variable length list of parameters supplying update data.</param>
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal strReceiptName As String, ByVal strReceiptOptionName As String, ByVal ParamArray aspParams() As SqlParameter)

        ' Same wrapping and logging pattern as the row-based overload; only the SET list differs.
        Using clsTrace As New modPerformance.TraceObject

            Dim strSql As String
            ' Collects one "[column] = @name" assignment per supplied parameter for the SET list.
            Dim lstBuffer As New List(Of String)

            Try

                ' Each parameter name doubles as a column name: "@ReceiptOptionValue" becomes
                ' "[ReceiptOptionValue] = @ReceiptOptionValue". The name must match a column, and
                ' the caller must not use @ReceiptName or @ReceiptOptionName, which this method
                ' adds itself for the WHERE clause.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        ' Thrown inside the Try, so it reaches the caller wrapped by the general
                        ' handler below, with this message after the table text.
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstBuffer.Add("[" & spParam.ParameterName.TrimStart("@"c) & "] = " & spParam.ParameterName)
                Next

                ' At least one parameter is needed: with none the SET list is empty and the server
                ' rejects the statement, which surfaces as the wrapped exception. Two parameters
                ' give "SET [ReceiptOptionSortOrder] = @ReceiptOptionSortOrder,
                ' [ReceiptOptionValue] = @ReceiptOptionValue".
                strSql = "UPDATE [PosReceiptOptions] SET " & String.Join(", ", lstBuffer.ToArray) & " " & _
                    "WHERE [ReceiptName] = @ReceiptName " & _
                        "AND [ReceiptOptionName] = @ReceiptOptionName"

                'execute the SQL command
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60

                    ' The key arrives as plain strings here; a Nothing string leaves the parameter
                    ' value unset, which SQL Server reports as a missing parameter.
                    scCommand.Parameters.Add("@ReceiptName", SqlDbType.VarChar).Value = strReceiptName
                    scCommand.Parameters.Add("@ReceiptOptionName", SqlDbType.VarChar).Value = strReceiptOptionName
                    ' The caller's SqlParameter objects themselves join this command's collection;
                    ' ADO.NET lets a parameter belong to only one collection, so each call needs
                    ' fresh parameter objects.
                    scCommand.Parameters.AddRange(aspParams)

                    scCommand.ExecuteNonQuery()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException

                clsTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                Dim exThrow As Exception

                clsTrace.Exception(ex)

                exThrow = New System.ApplicationException("clsDbPosReceiptOptions.Update: " & _
                        "Error updating record" & _
                        " in table ""PosReceiptOptions""" & _
                        ": " & ex.Message, ex)
                Throw exThrow

            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Retrieve a single Row, using default Where and Order By clauses.
    ''' </summary>
    ''' <returns>A clsDrPosReceiptOptions object.</returns>
    Friend Shared Function GetDataRow() As clsDrPosReceiptOptions

        Using clsTrace As New modPerformance.TraceObject

            ' Stays Nothing unless the query returns a row, so Nothing tells the caller the table
            ' is empty.
            Dim clsRow As clsDrPosReceiptOptions = Nothing

            Try

                ' No WHERE or ORDER BY: every row is read into memory and only the first is kept,
                ' and which row comes first is left to the server.
                Dim strSql = _
                    "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] " & _
                    "FROM [PosReceiptOptions]"

                ' Unlike Update, each query opens its own connection from the global connection
                ' string, so it runs outside any transaction the caller may hold.
                Using scConnection As New SqlConnection(g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60

                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            ' The filled table lives only for this block; the method hands back
                            ' just the row taken from it.
                            Using clsTable As New clsDtPosReceiptOptions
                                'get the data
                                sdaAdapter.Fill(clsTable)
                                If clsTable.Rows.Count > 0 Then
                                    'return the first row returned
                                    clsRow = clsTable.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    ' Explicit close before the Using disposes the connection; it is reached only
                    ' when nothing threw.
                    scConnection.Close()

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException

                clsTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                Dim exThrow As Exception

                clsTrace.Exception(ex)

                exThrow = New System.ApplicationException("clsDbPosReceiptOptions.GetDataRow: " & _
                    "Error retrieving data from table ""PosReceiptOptions""" & _
                    ": " & ex.Message, ex)
                Throw exThrow

            End Try

            ' Placed after the Try, so an error never gets here; the caller sees a row, Nothing,
            ' or an ApplicationException.
            Return clsRow

        End Using

    End Function

    ''' <summary>
    '''  Retrieve a row, using variable Where clause.
    ''' </summary>
    ''' <param name="aspParams">Variable length list of parameters supplying Where data.</param>
    ''' <returns>A clsDrPosReceiptOptions object.</returns>
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDrPosReceiptOptions

        ' Filters by the supplied parameters and returns the first matching row, or Nothing when
        ' none match.
        Using clsTrace As New modPerformance.TraceObject

            Dim clsRow As clsDrPosReceiptOptions = Nothing

            Try

                Dim strSql As String
                Dim lstBuffer As New List(Of String)

                strSql = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue]" & _
                    " FROM [PosReceiptOptions]"

                ' Each name becomes an equality test on the column of the same name, joined with
                ' AND: "@ReceiptName" and "@ReceiptOptionName" give "WHERE [ReceiptName] =
                ' @ReceiptName AND [ReceiptOptionName] = @ReceiptOptionName".
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Trim strips '@' from both ends, unlike TrimStart in the Update overload, so
                    ' a trailing '@' in a name is also dropped from the column name.
                    lstBuffer.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                ' With no parameters the WHERE clause is omitted and the whole table is read,
                ' giving the same result as the parameterless overload.
                If lstBuffer.Count > 0 Then
                    ' A parameter holding DBNull.Value is still compared with '=', which matches
                    ' no rows under SQL Server's default ANSI_NULLS setting.
                    strSql &= " WHERE " & Join(lstBuffer.ToArray, " AND ")
                End If

                'execute the SQL command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60

                        ' The same one-collection rule as Update applies: these parameters now
                        ' belong to this command and cannot be passed to a later call.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            Using dtTable As New clsDtPosReceiptOptions
                                'get the data
                                sdaAdapter.Fill(dtTable)
                                ' If several rows match, the first returned is kept; with no ORDER
                                ' BY that choice is the server's.
                                If dtTable.Rows.Count > 0 Then
                                    'return the first row returned
                                    clsRow = dtTable.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    scConnection.Close()

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException

                clsTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                Dim exThrow As Exception

                clsTrace.Exception(ex)

                exThrow = New System.ApplicationException("clsDbPosReceiptOptions.GetDataRow: " & _
                    "Error retrieving data from table ""PosReceiptOptions""" & _
                    ": " & ex.Message, ex)
                Throw exThrow

            End Try

            Return clsRow

        End Using

    End Function

    ''' <summary>
    '''  Retrieve a row, using variable Where clause. Produce Like comparisons for string parameters.
    ''' </summary>
    ''' <param name="aspParams">Variable length list of parameters supplying Where data.</param>
    ''' <returns>A clsDrPosReceiptOptions object.</returns>
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDrPosReceiptOptions

        ' Same as the filtered GetDataRow except that string-valued parameters are matched with
        ' LIKE.
        Using clsTrace As New modPerformance.TraceObject

            Dim clsRow As clsDrPosReceiptOptions = Nothing

            Try

                Dim strSql As String
                Dim lstBuffer As New List(Of String)

                strSql = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue]" & _
                    " FROM [PosReceiptOptions]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Only parameters whose Value is a .NET String get LIKE; numbers, Booleans and
                    ' DBNull fall back to '='. The caller supplies any wildcards: a value "Front%"
                    ' for @ReceiptName gives "[ReceiptName] LIKE @ReceiptName" and matches names
                    ' starting with Front, while a value with no % or _ acts much like equality.
                    If TypeOf spParam.Value Is String Then
                        lstBuffer.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstBuffer.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' No parameters means no WHERE clause and the first row of the whole table.
                If lstBuffer.Count > 0 Then
                    strSql &= " WHERE " & Join(lstBuffer.ToArray, " AND ")
                End If

                'execute the SQL command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60

                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            Using dtTable As New clsDtPosReceiptOptions
                                'get the data
                                sdaAdapter.Fill(dtTable)
                                ' A pattern can easily match several rows, and only the first
                                ' returned survives.
                                If dtTable.Rows.Count > 0 Then
                                    'return the first row returned
                                    clsRow = dtTable.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    scConnection.Close()

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException

                clsTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                Dim exThrow As Exception

                clsTrace.Exception(ex)

                exThrow = New System.ApplicationException("clsDbPosReceiptOptions.GetDataRow: " & _
                    "Error retrieving data from table ""PosReceiptOptions""" & _
                    ": " & ex.Message, ex)
                Throw exThrow

            End Try

            Return clsRow

        End Using

    End Function

    ''' <summary>
    ''' Retrieve a row using primary key.
    ''' </summary>
    ''' <returns>A clsDrPosReceiptOptions object.</returns>
    Friend Shared Function GetDataRow(ByVal strReceiptName As String, ByVal strReceiptOptionName As String) As clsDrPosReceiptOptions

        ' Looks a row up by both key columns together; both must match for a row to come back.
        Using clsTrace As New modPerformance.TraceObject

            Dim clsRow As clsDrPosReceiptOptions = Nothing

            Try

                Dim strSql = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue] " & _
                    "FROM [PosReceiptOptions] " & _
                    "WHERE [ReceiptName] = @ReceiptName" & _
                    " AND [ReceiptOptionName] = @ReceiptOptionName"

                Using scConnection As New SqlConnection(g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers the type from the argument, so .NET strings are sent
                        ' as NVarChar, unlike the VarChar used by Update. A Nothing argument
                        ' leaves the parameter without a value, which the server reports as
                        ' missing.
                        scCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)
                        scCommand.Parameters.AddWithValue("@ReceiptOptionName", strReceiptOptionName)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            Using clsTable As New clsDtPosReceiptOptions
                                'get the data
                                sdaAdapter.Fill(clsTable)
                                ' No match leaves clsRow as Nothing, which the caller must test
                                ' before using the result.
                                If clsTable.Rows.Count > 0 Then
                                    'return the first row returned
                                    clsRow = clsTable.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    scConnection.Close()

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException

                clsTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                Dim exThrow As Exception

                clsTrace.Exception(ex)

                exThrow = New System.ApplicationException("clsDbPosReceiptOptions.GetDataRow: " & _
                    "Error retrieving data from table ""PosReceiptOptions""" & _
                    ": " & ex.Message, ex)
                Throw exThrow

            End Try

            Return clsRow

        End Using

    End Function

    ''' <summary>
    ''' Retrieve all rows, using default Order By clause.
    ''' </summary>
    ''' <returns>A ClsDtPosReceiptOptions object.</returns>
    Friend Shared Function GetDataTable() As clsDtPosReceiptOptions

        ' Returns every row of the table in a new clsDtPosReceiptOptions.
        Using clsTrace As New modPerformance.TraceObject

            Try

                ' The statement has no ORDER BY, so row order is whatever the server returns.
                Dim strSql = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue]" & _
                    " FROM [PosReceiptOptions]"

                'execute the SQL command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60

                        ' The table below is not in a Using block because it is returned; the
                        ' caller owns it and is responsible for disposing it.
                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            'create a datatable to populate with the POS records
                            Dim clsTable As New clsDtPosReceiptOptions

                            'get the data
                            sdaAdapter.Fill(clsTable)

                            'return the data to the calling procedure
                            Return clsTable

                        End Using
                    End Using

                    ' Not reached on success, because Return leaves the Using blocks first; the
                    ' connection is still closed when its Using disposes it.
                    scConnection.Close()

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException

                ' Thread aborts skip the wrapping so they keep their own type.
                clsTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                Dim exThrow As Exception

                clsTrace.Exception(ex)

                exThrow = New System.ApplicationException("clsDbPosReceiptOptions.GetDataTable: " & _
                    "Error retrieving data from table ""PosReceiptOptions""" & _
                    ": " & ex.Message, ex)
                Throw exThrow

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Retrieve all rows, using user-supplied Order By clause.
    ''' </summary>
    ''' <param name="strOrderBy">Order By clause to use when retrieving data.</param>
    ''' <returns>A ClsDtPosReceiptOptions object.</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtPosReceiptOptions

        ' Same as GetDataTable() except that caller text follows ORDER BY; an empty or Nothing
        ' strOrderBy becomes "(SELECT NULL)", a constant expression SQL Server accepts that
        ' imposes no particular order.
        Using clsTrace As New modPerformance.TraceObject

            Try

                ' strOrderBy is inserted into the SQL text, not passed as a parameter, so it must
                ' be a complete ORDER BY list such as "[ReceiptOptionSortOrder],
                ' [ReceiptOptionName] DESC".
                Dim strSql = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue]" & _
                    " FROM [PosReceiptOptions] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'execute the SQL command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' A bad sort text fails here at execution, not before, and comes back wrapped
                    ' in an ApplicationException.
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60

                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            'create a datatable to populate with the POS records
                            Dim clsTable As New clsDtPosReceiptOptions

                            'get the data
                            sdaAdapter.Fill(clsTable)

                            'return the data to the calling procedure
                            Return clsTable

                        End Using
                    End Using

                    ' As in GetDataTable, the Return above leaves before this line and the Using
                    ' closes the connection.
                    scConnection.Close()

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException

                clsTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                Dim exThrow As Exception

                clsTrace.Exception(ex)

                exThrow = New System.ApplicationException("clsDbPosReceiptOptions.GetDataTable: " & _
                        "Error retrieving data from table ""PosReceiptOptions""" & _
                        ": " & ex.Message, ex)
                Throw exThrow

            End Try

        End Using

    End Function


    ''' <summary>
    ''' Retrieve rows using variable Where clause, and default Order By clause.
    ''' </summary>
    ''' <param name="aspParams">Variable length list of Where parameters.</param>
    ''' <returns>A ClsDtPosReceiptOptions object.</returns>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As clsDtPosReceiptOptions

        ' Equality-filtered table: each parameter adds one AND-joined "[column] = @name" test, and
        ' no parameters returns the whole table.
        Using clsTrace As New modPerformance.TraceObject

            Try

                Dim strSql As String
                Dim lstBuffer As New List(Of String)

                strSql = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue]" & _
                    " FROM [PosReceiptOptions]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Equality only, even for strings; GetDataTableLike is the variant that
                    ' produces LIKE.
                    lstBuffer.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                ' Skipping WHERE when the list is empty keeps the statement valid for a call with
                ' no parameters.
                If lstBuffer.Count > 0 Then
                    strSql &= " WHERE " & Join(lstBuffer.ToArray, " AND ")
                End If

                'execute the SQL command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60

                        ' The parameters must be attached before Fill runs the command, since the
                        ' SQL text names each of them.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            'create a datatable to populate with the POS records
                            Dim clsTable As New clsDtPosReceiptOptions

                            'get the data
                            sdaAdapter.Fill(clsTable)

                            'return the data to the calling procedure
                            Return clsTable

                        End Using
                    End Using

                    ' Skipped on success for the same reason as in GetDataTable; disposal still
                    ' closes the connection.
                    scConnection.Close()

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException

                clsTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                Dim exThrow As Exception

                clsTrace.Exception(ex)

                exThrow = New System.ApplicationException("clsDbPosReceiptOptions.GetDataTable: " & _
                        "Error retrieving data from table ""PosReceiptOptions""" & _
                        ": " & ex.Message, ex)
                Throw exThrow

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Retrieve rows using variable Where clause, and user-supplied Order By clause.
    ''' </summary>
    ''' <param name="strOrderBy">Order By clause to use when retrieving data.</param>
    ''' <param name="aspParams">Variable length list of Where parameters.</param>
    ''' <returns>A ClsDtPosReceiptOptions object.</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosReceiptOptions

        ' Combines the equality filter of GetDataTable with caller-supplied sort text.
        Using clsTrace As New modPerformance.TraceObject

            Try

                Dim strSql As String
                Dim lstBuffer As New List(Of String)

                strSql = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue]" & _
                    " FROM [PosReceiptOptions]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Same name-to-column rule as the other filtered queries, so a misspelled name
                    ' shows up as an invalid-column error from the server.
                    lstBuffer.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next

                ' An empty parameter list leaves only the ORDER BY, sorting the whole table.
                If lstBuffer.Count > 0 Then
                    strSql &= " WHERE " & Join(lstBuffer.ToArray, " AND ")
                End If

                ' ORDER BY is appended after WHERE, as SQL requires: @ReceiptName with strOrderBy
                ' "[ReceiptOptionSortOrder]" gives "... WHERE [ReceiptName] = @ReceiptName ORDER
                ' BY [ReceiptOptionSortOrder]".
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'execute the SQL command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60

                        ' The sort text carries no parameters; only the WHERE values are sent as
                        ' parameters.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            'create a datatable to populate with the POS records
                            Dim clsTable As New clsDtPosReceiptOptions

                            'get the data
                            sdaAdapter.Fill(clsTable)

                            'return the data to the calling procedure
                            Return clsTable

                        End Using
                    End Using

                    scConnection.Close()

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException

                clsTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                Dim exThrow As Exception

                clsTrace.Exception(ex)

                exThrow = New System.ApplicationException("clsDbPosReceiptOptions.GetDataTable: " & _
                        "Error retrieving data from table ""PosReceiptOptions""" & _
                        ": " & ex.Message, ex)
                Throw exThrow

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Retrieve rows using variable Where clause, and default Order By clause. Produce LIKE clauses for string comparisons.
    ''' </summary>
    ''' <param name="aspParams">Variable length list of Where parameters.</param>
    ''' <returns>A ClsDtPosReceiptOptions object.</returns>
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As clsDtPosReceiptOptions

        ' Returns every row matching the filters, using LIKE for string values and '=' for
        ' everything else.
        Using clsTrace As New modPerformance.TraceObject

            Try

                Dim strSql As String
                Dim lstBuffer As New List(Of String)

                strSql = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue]" & _
                    " FROM [PosReceiptOptions]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The choice depends on the runtime type of Value, so a parameter declared as
                    ' VarChar but holding an Integer still gets '='.
                    If TypeOf spParam.Value Is String Then
                        lstBuffer.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstBuffer.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                If lstBuffer.Count > 0 Then
                    ' Mixed parameters combine with AND, for example "[ReceiptName] LIKE
                    ' @ReceiptName AND [ReceiptOptionSortOrder] = @ReceiptOptionSortOrder".
                    strSql &= " WHERE " & Join(lstBuffer.ToArray, " AND ")
                End If

                'execute the SQL command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60

                        ' As with the other filtered queries, these parameter objects stay tied to
                        ' this command afterwards.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            'create a datatable to populate with the POS records
                            Dim clsTable As New clsDtPosReceiptOptions

                            'get the data
                            sdaAdapter.Fill(clsTable)

                            'return the data to the calling procedure
                            Return clsTable

                        End Using
                    End Using

                    scConnection.Close()

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException

                clsTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                Dim exThrow As Exception

                clsTrace.Exception(ex)

                exThrow = New System.ApplicationException("clsDbPosReceiptOptions.GetDataTable: " & _
                        "Error retrieving data from table ""PosReceiptOptions""" & _
                        ": " & ex.Message, ex)
                Throw exThrow

            End Try

        End Using

    End Function

    ''' <summary>
    ''' Retrieve rows using variable Where clause, and user-supplied Order By clause. Produce LIKE clauses for string comparisons.
    ''' </summary>
    ''' <param name="strOrderBy">Order By clause to use when retrieving data.</param>
    ''' <param name="aspParams">Variable length list of Where parameters.</param>
    ''' <returns>A ClsDtPosReceiptOptions object.</returns>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosReceiptOptions

        ' The most general query here: LIKE for string values, '=' otherwise, then the caller's
        ' sort text.
        Using clsTrace As New modPerformance.TraceObject

            Try

                Dim strSql As String
                Dim lstBuffer As New List(Of String)

                strSql = "SELECT [ReceiptName], [ReceiptOptionName], [ReceiptOptionSortOrder], [ReceiptOptionValue]" & _
                    " FROM [PosReceiptOptions]"

                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' A string value with no wildcard still goes through LIKE, so characters such
                    ' as % and _ inside it act as patterns unless the caller escapes them.
                    If TypeOf spParam.Value Is String Then
                        lstBuffer.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstBuffer.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next

                ' The WHERE clause must come before the ORDER BY that is appended next.
                If lstBuffer.Count > 0 Then
                    strSql &= " WHERE " & Join(lstBuffer.ToArray, " AND ")
                End If

                ' As in GetDataTableSort, strOrderBy goes into the SQL text verbatim and must be a
                ' valid ORDER BY list.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'execute the SQL command
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' Opens its own connection, like every query in this class, so it sees only
                    ' committed data under the server's default isolation level.
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60

                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            'create a datatable to populate with the POS records
                            Dim clsTable As New clsDtPosReceiptOptions

                            'get the data
                            sdaAdapter.Fill(clsTable)

                            'return the data to the calling procedure
                            Return clsTable

                        End Using
                    End Using

                    ' Reached only if Return were skipped; on success the Using blocks dispose the
                    ' adapter, command and connection in turn.
                    scConnection.Close()

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException

                ' Thread aborts are logged and rethrown unchanged, as in every method of this
                ' class.
                clsTrace.Exception(exThreadAbort)
                Throw

            Catch ex As Exception

                Dim exThrow As Exception

                ' Any other failure, including a malformed sort text or a missing '@', is logged
                ' and then wrapped before being rethrown.
                clsTrace.Exception(ex)

                exThrow = New System.ApplicationException("clsDbPosReceiptOptions.GetDataTable: " & _
                        "Error retrieving data from table ""PosReceiptOptions""" & _
                        ": " & ex.Message, ex)
                Throw exThrow

            End Try

        End Using

    End Function

End Class

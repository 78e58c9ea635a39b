' Reads rows of the PosMarkdowns table into a new clsDtPosMarkdowns table or a new
' clsDsPosMarkdowns data set. Some variants add a WHERE clause built from SqlParameter names
' (equality, or LIKE for string values), and some add an ORDER BY string that first passes
' SafeOrderBy. Every query method opens its own connection from g_strConnectionString and runs the
' same five-column SELECT with a 60-second timeout. It fills a fresh container and disposes the
' adapter, command and connection before returning. Failures are reported to a
' modPerformance.TraceObject. Apart from thread aborts, they are then rethrown wrapped in an
' ApplicationException.
Partial Public NotInheritable Class clsDbPosMarkdowns

    '---------------------------------------------------------------------------
    ' Query methods
    '---------------------------------------------------------------------------
#Region "Query Methods"

    '---------------------------------------------------------------------------
    '   Allow only column names, brackets, commas, dots and sort words in ORDER BY
    '---------------------------------------------------------------------------
    Private Shared Function SafeOrderBy(strOrderBy As String) As String
        ' An empty or null string becomes "(SELECT NULL)". SQL Server accepts this as an ORDER BY
        ' expression that imposes no particular row order, so a caller passing "" still gets a
        ' valid statement.
        If String.IsNullOrEmpty(strOrderBy) Then Return "(SELECT NULL)"
        ' The returned text is concatenated directly into the SQL, so this regex match against the
        ' shared g_strOrderByListPattern is the only check it gets. Whether a value such as
        ' "[POSMarkdownName] DESC, POSMarkdownID" passes depends entirely on that pattern.
        If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then
            ' Every caller runs SafeOrderBy inside its Try block. This exception therefore reaches
            ' the caller's caller wrapped in a second ApplicationException carrying the "Error
            ' retrieving data" prefix, and no connection has been opened yet.
            Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        ' The accepted text is returned unchanged, with its original case, brackets and spacing.
        Return strOrderBy
    End Function

    '---------------------------------------------------------------------------
    '   Get all items from the table
    '---------------------------------------------------------------------------
    Friend Shared Function GetDataTable() As clsDbPosMarkdowns.clsDtPosMarkdowns
        ' The trace object wraps the whole call, including the Return, so it is disposed on both
        ' the success and the failure paths.
        Using objTrace As New modPerformance.TraceObject
            ' Declared outside the Try so it is still in scope for the Return. Every Catch
            ' rethrows, so the Return is reached only after Fill has completed.
            Dim objDt As clsDbPosMarkdowns.clsDtPosMarkdowns
            Try
                Dim strSQL As String =
                     "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] " &
                     "FROM [PosMarkdowns]"
                ' Each call opens and releases its own connection, so no connection or transaction
                ' state is shared between these methods.
                Using cnn As New SqlClient.SqlConnection(g_strConnectionString)
                    cnn.Open()
                    Using cmd As New SqlClient.SqlCommand(strSQL, cnn)
                        ' Sixty seconds, replacing SqlCommand's default of 30, for every query in
                        ' this class.
                        cmd.CommandTimeout = 60
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            objDt = New clsDbPosMarkdowns.clsDtPosMarkdowns
                            ' Fill adds every returned row to the new table. When no rows exist
                            ' the caller gets an empty table, never Nothing.
                            da.Fill(objDt)
                        End Using
                    End Using
                    ' The surrounding Using still disposes the connection when Open or Fill throws
                    ' and this Close is skipped.
                    cnn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' A thread abort is logged and rethrown as-is, so it is never turned into an
                ' ApplicationException.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' The original exception, such as a SqlException with its error number, stays
                ' available as InnerException, and its message is appended to the wrapper's text.
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataTable: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
            Return objDt
        End Using
    End Function
    ''' <summary>
    ''' Same query as the parameterless GetDataTable plus an ORDER BY. Passing "" yields the rows in
    ''' no defined order through the SafeOrderBy fallback.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String) As clsDbPosMarkdowns.clsDtPosMarkdowns
        Using objTrace As New modPerformance.TraceObject
            Dim objDt As clsDbPosMarkdowns.clsDtPosMarkdowns
            Try
                ' SafeOrderBy runs while the string is built, before the connection opens, so a
                ' rejected clause costs no database round trip.
                Dim strSQL As String =
                     "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] " &
                     "FROM [PosMarkdowns] ORDER BY " & SafeOrderBy(strOrderBy)
                Using cnn As New SqlClient.SqlConnection(g_strConnectionString)
                    cnn.Open()
                    Using cmd As New SqlClient.SqlCommand(strSQL, cnn)
                        cmd.CommandTimeout = 60
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            objDt = New clsDbPosMarkdowns.clsDtPosMarkdowns
                            da.Fill(objDt)
                        End Using
                    End Using
                    cnn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataTable: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
            Return objDt
        End Using
    End Function
    '---------------------------------------------------------------------------
    '   Get items from the tables based on a query
    '---------------------------------------------------------------------------
    Friend Shared Function GetDataTable(ParamArray aspParams() As SqlClient.SqlParameter) As clsDbPosMarkdowns.clsDtPosMarkdowns
        Using objTrace As New modPerformance.TraceObject
            Dim objDt As clsDbPosMarkdowns.clsDtPosMarkdowns
            Try
                ' Collects one condition per parameter, and these are later joined with AND.
                Dim lstWhere As New List(Of String)
                Dim strSQL As String =
                     "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] " &
                     "FROM [PosMarkdowns]"
                ' With no parameters the loop adds nothing and all rows are returned. A call
                ' written with no arguments binds to the parameterless GetDataTable, because
                ' Visual Basic prefers an overload that needs no ParamArray expansion. Passing
                ' Nothing as the array makes For Each throw, and that error comes back wrapped.
                For Each aspParam In aspParams
                    ' The leading '@' is required because the same name serves both as the
                    ' placeholder and, once stripped, as the column name.
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' For example, a parameter "@POSMarkdownEnabled" gives "[POSMarkdownEnabled] =
                    ' @POSMarkdownEnabled". Trim removes '@' from both ends of the name. The
                    ' column name is not checked against the five selected columns, so an unknown
                    ' name fails at the server.
                    lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next
                ' Two parameters, @POSMarkdownType and @POSMarkdownEnabled, give "... FROM
                ' [PosMarkdowns] WHERE [POSMarkdownType] = @POSMarkdownType AND
                ' [POSMarkdownEnabled] = @POSMarkdownEnabled".
                If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                Using cnn As New SqlClient.SqlConnection(g_strConnectionString)
                    cnn.Open()
                    Using cmd As New SqlClient.SqlCommand(strSQL, cnn)
                        cmd.CommandTimeout = 60
                        ' The caller's own SqlParameter objects are attached, not copies. ADO.NET
                        ' lets a parameter belong to only one command's collection, so a later
                        ' call needs fresh parameter instances rather than the same ones.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            objDt = New clsDbPosMarkdowns.clsDtPosMarkdowns
                            da.Fill(objDt)
                        End Using
                    End Using
                    cnn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataTable: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
            Return objDt
        End Using
    End Function
    ''' <summary>
    ''' Combines the equality filter of GetDataTable(ParamArray) with the ordering of
    ''' GetDataTableSort. The sort string comes first because a ParamArray must be the last
    ''' parameter.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, ParamArray aspParams() As SqlClient.SqlParameter) As clsDbPosMarkdowns.clsDtPosMarkdowns
        Using objTrace As New modPerformance.TraceObject
            Dim objDt As clsDbPosMarkdowns.clsDtPosMarkdowns
            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String =
                     "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] " &
                     "FROM [PosMarkdowns]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next
                ' An empty parameter list leaves no WHERE, so the statement becomes a plain sorted
                ' SELECT of every row.
                If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                ' ORDER BY must follow the WHERE clause in SQL, so it is appended only after the
                ' filter. For example, one parameter @POSMarkdownType with "POSMarkdownName" gives
                ' "... WHERE [POSMarkdownType] = @POSMarkdownType ORDER BY POSMarkdownName".
                strSQL &= " ORDER BY " & SafeOrderBy(strOrderBy)
                Using cnn As New SqlClient.SqlConnection(g_strConnectionString)
                    cnn.Open()
                    Using cmd As New SqlClient.SqlCommand(strSQL, cnn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            objDt = New clsDbPosMarkdowns.clsDtPosMarkdowns
                            da.Fill(objDt)
                        End Using
                    End Using
                    cnn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataTable: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
            Return objDt
        End Using
    End Function
    '---------------------------------------------------------------------------
    '   Get items from the tables based on like fields query
    '---------------------------------------------------------------------------
    Friend Shared Function GetDataTableLike(ParamArray aspParams() As SqlClient.SqlParameter) As clsDbPosMarkdowns.clsDtPosMarkdowns
        Using objTrace As New modPerformance.TraceObject
            Dim objDt As clsDbPosMarkdowns.clsDtPosMarkdowns
            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String =
                     "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] " &
                     "FROM [PosMarkdowns]"
                ' Same loop as the equality version, except the operator is chosen per parameter
                ' from the runtime type of its Value.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' A String value produces LIKE, so the caller supplies any wildcards. For
                    ' example, @POSMarkdownName = "Staff%" matches names beginning with "Staff",
                    ' while "Staff" without wildcards matches only that exact text. The test uses
                    ' Value, not SqlDbType, so a string-typed parameter whose Value is Nothing or
                    ' DBNull takes the "=" branch.
                    If TypeOf aspParam.Value Is String Then
                        lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        ' Numbers, booleans and other non-string values keep exact matching. A mix
                        ' is allowed, for example "[POSMarkdownName] LIKE @POSMarkdownName AND
                        ' [POSMarkdownEnabled] = @POSMarkdownEnabled".
                        lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                Using cnn As New SqlClient.SqlConnection(g_strConnectionString)
                    cnn.Open()
                    Using cmd As New SqlClient.SqlCommand(strSQL, cnn)
                        cmd.CommandTimeout = 60
                        ' The value sent for a LIKE condition is exactly what the caller set,
                        ' wildcards included. Nothing here adds '%' or escapes '_', '[' or '%'.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            objDt = New clsDbPosMarkdowns.clsDtPosMarkdowns
                            da.Fill(objDt)
                        End Using
                    End Using
                    cnn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataTable: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
            Return objDt
        End Using
    End Function
    ''' <summary>
    ''' Same filter rules as GetDataTableLike, with the rows returned in the order given by
    ''' strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, ParamArray aspParams() As SqlClient.SqlParameter) As clsDbPosMarkdowns.clsDtPosMarkdowns
        Using objTrace As New modPerformance.TraceObject
            Dim objDt As clsDbPosMarkdowns.clsDtPosMarkdowns
            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String =
                     "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] " &
                     "FROM [PosMarkdowns]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' The operator choice happens before the ORDER BY is appended, so the sort
                    ' string never affects which conditions are built.
                    If TypeOf aspParam.Value Is String Then
                        lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                ' The ORDER BY is appended after the LIKE/equality filter. An empty sort string
                ' adds "ORDER BY (SELECT NULL)".
                strSQL &= " ORDER BY " & SafeOrderBy(strOrderBy)
                Using cnn As New SqlClient.SqlConnection(g_strConnectionString)
                    cnn.Open()
                    Using cmd As New SqlClient.SqlCommand(strSQL, cnn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            objDt = New clsDbPosMarkdowns.clsDtPosMarkdowns
                            da.Fill(objDt)
                        End Using
                    End Using
                    cnn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataTable: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
            Return objDt
        End Using
    End Function
    '---------------------------------------------------------------------------
    '   Get existing item from the table
    '---------------------------------------------------------------------------
    Friend Shared Function GetDataTable(intPOSMarkdownID As Integer) As clsDbPosMarkdowns.clsDtPosMarkdowns
        Using objTrace As New modPerformance.TraceObject
            Dim objDt As clsDbPosMarkdowns.clsDtPosMarkdowns
            Try
                ' The key filter is fixed text, and the ID travels only as a parameter. The result
                ' holds no rows when no row has that ID.
                Dim strSQL As String =
                     "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] " &
                     "FROM [PosMarkdowns] " &
                     "WHERE [POSMarkdownID] = @POSMarkdownID"
                Using cnn As New SqlClient.SqlConnection(g_strConnectionString)
                    cnn.Open()
                    Using cmd As New SqlClient.SqlCommand(strSQL, cnn)
                        cmd.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the Integer argument, giving an
                        ' int parameter that matches the placeholder in the statement.
                        cmd.Parameters.AddWithValue("@POSMarkdownID", intPOSMarkdownID)
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            objDt = New clsDbPosMarkdowns.clsDtPosMarkdowns
                            da.Fill(objDt)
                        End Using
                    End Using
                    cnn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataTable: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
            Return objDt
        End Using
    End Function
    ''' <summary>
    ''' This is distinct from GetDataTableSort(String, ParamArray) by the Integer second argument,
    ''' so passing an Integer ID selects this fixed key filter rather than the name-built WHERE.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, intPOSMarkdownID As Integer) As clsDbPosMarkdowns.clsDtPosMarkdowns
        Using objTrace As New modPerformance.TraceObject
            Dim objDt As clsDbPosMarkdowns.clsDtPosMarkdowns
            Try
                Dim strSQL As String =
                     "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] " &
                     "FROM [PosMarkdowns] " &
                     "WHERE [POSMarkdownID] = @POSMarkdownID ORDER BY " & SafeOrderBy(strOrderBy)
                Using cnn As New SqlClient.SqlConnection(g_strConnectionString)
                    cnn.Open()
                    Using cmd As New SqlClient.SqlCommand(strSQL, cnn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddWithValue("@POSMarkdownID", intPOSMarkdownID)
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            objDt = New clsDbPosMarkdowns.clsDtPosMarkdowns
                            da.Fill(objDt)
                        End Using
                    End Using
                    cnn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataTable: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
            Return objDt
        End Using
    End Function
    '---------------------------------------------------------------------------
    '   Get all items from the table
    '---------------------------------------------------------------------------
    Friend Shared Function GetDataSet() As clsDsPosMarkdowns
        ' Same query as the parameterless GetDataTable, but the rows are delivered inside a
        ' clsDsPosMarkdowns data set instead of a bare table.
        Using objTrace As New modPerformance.TraceObject
            Dim objDs As clsDsPosMarkdowns
            Try
                Dim strSQL As String =
                     "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] " &
                     "FROM [PosMarkdowns]"
                Using cnn As New SqlClient.SqlConnection(g_strConnectionString)
                    cnn.Open()
                    Using cmd As New SqlClient.SqlCommand(strSQL, cnn)
                        cmd.CommandTimeout = 60
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            ' A new data set is created for every call, so callers never see rows
                            ' left over from earlier fills.
                            objDs = New clsDsPosMarkdowns
                            ' Passing the table name makes Fill load the rows into the data set's
                            ' table called "PosMarkdowns". The adapter creates a table with that
                            ' name when the set has none.
                            da.Fill(objDs, "PosMarkdowns")
                        End Using
                    End Using
                    cnn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' The wrapper's prefix names GetDataSet, so data-set failures can be told apart
                ' from the table-returning methods in logs.
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataSet: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
            Return objDs
        End Using
    End Function
    ''' <summary>
    ''' Sorted variant of GetDataSet. A rejected ORDER BY string stops the call before the
    ''' connection opens.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String) As clsDsPosMarkdowns
        Using objTrace As New modPerformance.TraceObject
            Dim objDs As clsDsPosMarkdowns
            Try
                ' The sort text is checked by SafeOrderBy as the statement is assembled, then
                ' joined to the unfiltered SELECT.
                Dim strSQL As String =
                     "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] " &
                     "FROM [PosMarkdowns] ORDER BY " & SafeOrderBy(strOrderBy)
                Using cnn As New SqlClient.SqlConnection(g_strConnectionString)
                    cnn.Open()
                    Using cmd As New SqlClient.SqlCommand(strSQL, cnn)
                        cmd.CommandTimeout = 60
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            objDs = New clsDsPosMarkdowns
                            ' Ordering is applied by the server, so the rows land in the
                            ' "PosMarkdowns" table in the requested order. A DataView or Select
                            ' over it may still reorder them.
                            da.Fill(objDs, "PosMarkdowns")
                        End Using
                    End Using
                    cnn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataSet: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
            Return objDs
        End Using
    End Function
    '---------------------------------------------------------------------------
    '   Get items from the tables based on a query
    '---------------------------------------------------------------------------
    Friend Shared Function GetDataSet(ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosMarkdowns
        ' Equality-filter version for data sets. It builds the WHERE clause exactly as
        ' GetDataTable(ParamArray) does.
        Using objTrace As New modPerformance.TraceObject
            Dim objDs As clsDsPosMarkdowns
            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String =
                     "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] " &
                     "FROM [PosMarkdowns]"
                ' Each parameter adds "[Column] = @Column". A name without the leading '@' aborts
                ' the call before any SQL runs.
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                Using cnn As New SqlClient.SqlConnection(g_strConnectionString)
                    cnn.Open()
                    Using cmd As New SqlClient.SqlCommand(strSQL, cnn)
                        cmd.CommandTimeout = 60
                        ' The parameters are attached after the statement text is final, so every
                        ' placeholder in the WHERE clause has a matching parameter object.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            objDs = New clsDsPosMarkdowns
                            da.Fill(objDs, "PosMarkdowns")
                        End Using
                    End Using
                    cnn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataSet: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
            Return objDs
        End Using
    End Function
    ''' <summary>
    ''' Filtered and sorted data-set variant. As in the table version, the WHERE clause is assembled
    ''' before the ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosMarkdowns
        Using objTrace As New modPerformance.TraceObject
            Dim objDs As clsDsPosMarkdowns
            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String =
                     "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] " &
                     "FROM [PosMarkdowns]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                ' For example, with no parameters and an empty sort string the statement becomes
                ' "... FROM [PosMarkdowns] ORDER BY (SELECT NULL)".
                strSQL &= " ORDER BY " & SafeOrderBy(strOrderBy)
                Using cnn As New SqlClient.SqlConnection(g_strConnectionString)
                    cnn.Open()
                    Using cmd As New SqlClient.SqlCommand(strSQL, cnn)
                        cmd.CommandTimeout = 60
                        ' The same parameter objects named in the WHERE clause are added here, so
                        ' their names must not change between building the text and executing.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            objDs = New clsDsPosMarkdowns
                            da.Fill(objDs, "PosMarkdowns")
                        End Using
                    End Using
                    cnn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataSet: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
            Return objDs
        End Using
    End Function
    '---------------------------------------------------------------------------
    '   Get items from the tables based on like fields query
    '---------------------------------------------------------------------------
    Friend Shared Function GetDataSetLike(ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosMarkdowns
        ' LIKE-filter version for data sets. It follows the same per-value operator choice as
        ' GetDataTableLike.
        Using objTrace As New modPerformance.TraceObject
            Dim objDs As clsDsPosMarkdowns
            Try
                Dim lstWhere As New List(Of String)
                Dim strSQL As String =
                     "SELECT [POSMarkdownID], [POSMarkdownName], [POSMarkdownType], [POSMarkdownAmount], [POSMarkdownEnabled] " &
                     "FROM [PosMarkdowns]"
                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    ' Only String values get LIKE. A numeric ID passed as an Integer is still
                    ' compared with "=".
                    If TypeOf aspParam.Value Is String Then
                        lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        lstWhere.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next
                ' With several parameters the conditions are joined with AND, so a row must
                ' satisfy every LIKE and every equality to be returned.
                If lstWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                Using cnn As New SqlClient.SqlConnection(g_strConnectionString)
                    cnn.Open()
                    Using cmd As New SqlClient.SqlCommand(strSQL, cnn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            objDs = New clsDsPosMarkdowns
                            ' The matched rows go into the data set's "PosMarkdowns" table. When
                            ' nothing matches, that table is present but empty.
                            da.Fill(objDs, "PosMarkdowns")
                        End Using
                    End Using
                    cnn.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' As in every method here, the original failure is kept as InnerException behind
                ' the GetDataSet prefix.
                Throw New ApplicationException("clsDbPosMarkdowns.GetDataSet: Error retrieving data from table ""PosMarkdowns"": " & ex.Message, ex)
            End Try
            Return objDs
        End Using
    End Function

#End Region

End Class

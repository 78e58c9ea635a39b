' Reads rows of the POSKitItemExclude table into a caller's DataSet through shared overloads. The
' overloads differ only in how the connection is obtained, how rows are filtered and whether they
' are sorted. Each builds a SELECT over the same six columns, adds an optional WHERE and an
' optional ORDER BY, and lets a SqlDataAdapter fill the DataSet table named POSKitItemExclude.
' Overloads without a connection argument open their own connection from g_strConnectionString;
' the others run on the caller's connection and, where one is given, its transaction. Every
' failure except a thread abort is passed to a TraceObject and rethrown wrapped in an
' ApplicationException.
Option Explicit On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPOSKitItemExclude

    ''' <summary>
    ''' Filters on each supplied parameter, testing String values with LIKE and other values with =,
    ''' then sorts by strOrderBy. It opens its own connection from g_strConnectionString, so it
    ''' cannot take part in a caller's transaction. Calling it with no parameters reads every row,
    ''' sorted.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)

        ' The tracer spans the whole method and is disposed on every exit path, including after
        ' either catch rethrows.
        Using trace As New TraceObject()
            Try
                ' Rows land in a DataSet table of this name. Fill creates the table if it is
                ' absent and otherwise adds to it. If that table already has a primary key, rows
                ' with matching keys are refreshed rather than duplicated.
                Const _TABLE_NAME As String = "POSKitItemExclude"

                Dim strSQL As String
                ' Holds one condition per supplied parameter, in the order the caller passed them.
                Dim asLikeSQL As New List(Of String)

                ' Setup the SQL clause
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"

                ' Setup the parameter details
                For Each sqlParam As SqlParameter In aspParams

                    ' The column name is derived from the parameter name, so a name without '@' is
                    ' rejected before any SQL runs. This throws inside the Try, so the caller
                    ' receives it wrapped by the general catch below, with this text after the
                    ' standard prefix.
                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If

                    ' A String value gives a LIKE test, so the caller can pass % and _ wildcards.
                    ' Any other value type, such as a Guid or Boolean, gives an equality test. A
                    ' DBNull value takes the = branch, and = against NULL is never true in SQL, so
                    ' such a parameter matches no rows.
                    If TypeOf sqlParam.Value Is String Then
                        ' Trim strips '@' from both ends, so the parameter name doubles as the
                        ' bracketed column name. For example, @ProductCode with value "AB%" yields
                        ' [ProductCode] LIKE @ProductCode.
                        asLikeSQL.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] LIKE " & sqlParam.ParameterName)
                    Else
                        asLikeSQL.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] = " & sqlParam.ParameterName)
                    End If

                Next sqlParam

                ' Conditions are joined with AND, so every parameter must match. With @ProductCode
                ' = "AB%" and @POSKitItemExcludeIsActive = True, the clause becomes WHERE
                ' [ProductCode] LIKE @ProductCode AND [POSKitItemExcludeIsActive] =
                ' @POSKitItemExcludeIsActive. An empty ParamArray leaves the list empty, so the
                ' WHERE is omitted and all rows are read.
                If asLikeSQL.Count > 0 Then strSQL &= " WHERE " & Join(asLikeSQL.ToArray, " AND ")
                ' strOrderBy is appended verbatim after the optional WHERE, so it must be valid
                ' ORDER BY text such as [ProductCode] DESC. An empty string leaves a bare ORDER
                ' BY, which the server rejects; the caller then sees the wrapped
                ' ApplicationException.
                strSQL = strSQL & " ORDER BY " & strOrderBy

                Using sqlConn As New SqlClient.SqlConnection(g_strConnectionString)

                    ' The connection is opened here, so Fill finds it open and leaves it open. End
                    ' Using still disposes it if Fill throws.
                    sqlConn.Open()

                    Using sqlCmd As New SqlCommand(strSQL, sqlConn)

                        ' A query running longer than five seconds fails with a timeout
                        ' SqlException, which the general catch wraps.
                        sqlCmd.CommandTimeout = 5
                        ' The caller's own SqlParameter objects are attached after the text is
                        ' built, so each placeholder in the WHERE finds a value with the same
                        ' name. An SqlParameter can belong to only one parameter collection at a
                        ' time, so passing one still attached to another command throws here.
                        sqlCmd.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(sqlCmd)

                            sdaAdapter.Fill(dsDataSet, _TABLE_NAME)

                        End Using

                    End Using

                    ' Closes the connection before the block ends; disposing it at End Using would
                    ' also close it.
                    sqlConn.Close()

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                ' A thread abort is rethrown unchanged with a bare Throw, which keeps its type and
                ' stack. Without this catch, the general catch below would wrap it.
                trace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' All other failures are rethrown as ApplicationException with the original as
                ' InnerException: the '@' check, SQL errors from a bad column name or ORDER BY,
                ' and timeouts. The message prefix reads Fill in every overload of this file,
                ' whichever one failed.
                Throw New ApplicationException("clsDbPOSKitItemExclude.Fill: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Reads the rows whose POSKitItemExcludeID equals the given Guid, unsorted, on a connection
    ''' opened from g_strConnectionString. The WHERE text is fixed and only the value varies,
    ''' through the parameter.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal guidPOSKitItemExcludeID As System.Guid)

        Using trace As New TraceObject()
            Try
                Const _TABLE_NAME As String = "POSKitItemExclude"

                Dim strSQL As String

                ' Setup the SQL clause
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude] WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID"

                ' This connection is created and owned here and is disposed when the block ends,
                ' whether Fill succeeds or throws.
                Using sqlConn As New SqlClient.SqlConnection(g_strConnectionString)

                    sqlConn.Open()

                    Using sqlCmd As New SqlCommand(strSQL, sqlConn)

                        sqlCmd.CommandTimeout = 5
                        ' AddWithValue infers the SQL type from the Guid, so the value is sent as
                        ' uniqueidentifier to match the @POSKitItemExcludeID placeholder in the
                        ' fixed WHERE.
                        sqlCmd.Parameters.AddWithValue("@POSKitItemExcludeID", guidPOSKitItemExcludeID)

                        Using sdaAdapter As New SqlDataAdapter(sqlCmd)

                            sdaAdapter.Fill(dsDataSet, _TABLE_NAME)

                        End Using

                    End Using

                    sqlConn.Close()

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                trace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Fill: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Performs the same ID lookup as the Guid overload of Fill on its own connection, with
    ''' strOrderBy appended after the WHERE. The ordering only has an effect when more than one row
    ''' carries the ID.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal guidPOSKitItemExcludeID As System.Guid)

        Using trace As New TraceObject()
            Try
                Const _TABLE_NAME As String = "POSKitItemExclude"

                ' The WHERE and the ORDER BY are built into a single string, so strOrderBy must be
                ' valid SQL text that can follow the WHERE.
                Dim strSQL As String

                ' Setup the SQL clause
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude] WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID ORDER BY " & strOrderBy

                Using sqlConn As New SqlClient.SqlConnection(g_strConnectionString)

                    sqlConn.Open()

                    Using sqlCmd As New SqlCommand(strSQL, sqlConn)

                        sqlCmd.CommandTimeout = 5
                        ' The parameter name must match the placeholder in the fixed WHERE
                        ' exactly, including the '@'.
                        sqlCmd.Parameters.AddWithValue("@POSKitItemExcludeID", guidPOSKitItemExcludeID)

                        Using sdaAdapter As New SqlDataAdapter(sqlCmd)

                            sdaAdapter.Fill(dsDataSet, _TABLE_NAME)

                        End Using

                    End Using

                    sqlConn.Close()

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                trace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Fill: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Reads every row, unsorted, on the caller's connection. The connection is not opened, closed
    ''' or disposed here. SqlDataAdapter.Fill opens a closed connection for the call and closes it
    ''' afterwards, and leaves an open one open, so the caller keeps ownership and state either way.
    ''' If the connection has a pending local transaction, this command is not enlisted in it and
    ''' fails; the transaction overloads cover that case.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection)

        Using trace As New TraceObject()
            Try
                Const _TABLE_NAME As String = "POSKitItemExclude"

                Dim strSQL As String

                ' Setup the SQL clause
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"

                ' Only the command and the adapter are disposed here; scConnection outlives this
                ' method.
                Using sqlCmd As New SqlCommand(strSQL, scConnection)

                    sqlCmd.CommandTimeout = 5

                    Using sdaAdapter As New SqlDataAdapter(sqlCmd)

                        sdaAdapter.Fill(dsDataSet, _TABLE_NAME)

                    End Using

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                trace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Fill: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Reads every row on the caller's connection, sorted by the raw strOrderBy text. The
    ''' connection is handled as in the unfiltered Fill that takes a connection.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection)

        Using trace As New TraceObject()
            Try
                Const _TABLE_NAME As String = "POSKitItemExclude"

                Dim strSQL As String

                ' Setup the SQL clause
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude] ORDER BY " & strOrderBy

                Using sqlCmd As New SqlCommand(strSQL, scConnection)

                    ' This timeout applies only to this command and does not change any setting on
                    ' the shared connection.
                    sqlCmd.CommandTimeout = 5

                    Using sdaAdapter As New SqlDataAdapter(sqlCmd)

                        sdaAdapter.Fill(dsDataSet, _TABLE_NAME)

                    End Using

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                trace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Fill: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Applies an exact-match filter on the caller's connection. Unlike the Like overloads, every
    ''' parameter becomes an = test whatever its value type, so a String value containing % is
    ''' compared literally.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        Using trace As New TraceObject()
            Try
                Const _TABLE_NAME As String = "POSKitItemExclude"

                Dim strSQL As String
                Dim asWhereSQL As New List(Of String)

                ' Setup the SQL clause
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"

                ' Setup the parameter details
                For Each sqlParam As SqlParameter In aspParams

                    ' A name without '@' is rejected before the command exists, so nothing is sent
                    ' on the caller's connection.
                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If

                    ' For example, @POSKitItemID yields [POSKitItemID] = @POSKitItemID. The
                    ' trimmed name must be a real column of the table, or the server rejects the
                    ' query.
                    asWhereSQL.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] = " & sqlParam.ParameterName)

                Next sqlParam

                ' Two parameters give WHERE [A] = @A AND [B] = @B. No parameters give no WHERE, so
                ' all rows are read.
                If asWhereSQL.Count > 0 Then strSQL &= " WHERE " & Join(asWhereSQL.ToArray, " AND ")

                Using sqlCmd As New SqlCommand(strSQL, scConnection)

                    sqlCmd.CommandTimeout = 5
                    ' Parameters are attached only after every name has passed the '@' check. A
                    ' rejected call therefore leaves the caller's parameters unattached to any
                    ' command.
                    sqlCmd.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(sqlCmd)

                        sdaAdapter.Fill(dsDataSet, _TABLE_NAME)

                    End Using

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                trace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Fill: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Applies an exact-match filter like the Fill above and then sorts by strOrderBy, on the
    ''' caller's connection without a transaction.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        Using trace As New TraceObject()
            Try
                Const _TABLE_NAME As String = "POSKitItemExclude"

                Dim strSQL As String
                Dim asWhereSQL As New List(Of String)

                ' Setup the SQL clause
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"

                ' Setup the parameter details
                For Each sqlParam As SqlParameter In aspParams

                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If

                    ' Each condition is a plain equality, even for String values.
                    asWhereSQL.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] = " & sqlParam.ParameterName)

                Next sqlParam

                If asWhereSQL.Count > 0 Then strSQL &= " WHERE " & Join(asWhereSQL.ToArray, " AND ")
                ' ORDER BY is appended after the optional WHERE, so the text stays in valid clause
                ' order whether or not parameters were given.
                strSQL = strSQL & " ORDER BY " & strOrderBy

                Using sqlCmd As New SqlCommand(strSQL, scConnection)

                    sqlCmd.CommandTimeout = 5
                    sqlCmd.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(sqlCmd)

                        sdaAdapter.Fill(dsDataSet, _TABLE_NAME)

                    End Using

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                trace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Fill: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Applies the same filter as FillLikeSort, with LIKE for String values and = otherwise, but
    ''' without ORDER BY, on the caller's connection.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        Using trace As New TraceObject()
            Try
                Const _TABLE_NAME As String = "POSKitItemExclude"

                Dim strSQL As String
                Dim asLikeSQL As New List(Of String)

                ' Setup the SQL clause
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"

                ' Setup the parameter details
                For Each sqlParam As SqlParameter In aspParams

                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If

                    ' The choice between LIKE and = depends on the runtime type of each
                    ' parameter's Value, not on its SqlDbType.
                    If TypeOf sqlParam.Value Is String Then
                        asLikeSQL.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] LIKE " & sqlParam.ParameterName)
                    Else
                        asLikeSQL.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] = " & sqlParam.ParameterName)
                    End If

                Next sqlParam

                If asLikeSQL.Count > 0 Then strSQL &= " WHERE " & Join(asLikeSQL.ToArray, " AND ")

                Using sqlCmd As New SqlCommand(strSQL, scConnection)

                    sqlCmd.CommandTimeout = 5
                    ' The placeholders in the WHERE are bound to these same parameter objects by
                    ' name.
                    sqlCmd.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(sqlCmd)

                        sdaAdapter.Fill(dsDataSet, _TABLE_NAME)

                    End Using

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                trace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Fill: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Applies the same LIKE-for-strings filter and ORDER BY as the first FillLikeSort, but on the
    ''' caller's connection, which this method does not open or dispose.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        Using trace As New TraceObject()
            Try
                Const _TABLE_NAME As String = "POSKitItemExclude"

                Dim strSQL As String
                Dim asLikeSQL As New List(Of String)

                ' Setup the SQL clause
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"

                ' Setup the parameter details
                For Each sqlParam As SqlParameter In aspParams

                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If

                    ' Every String value, even one with no wildcard, is compared with LIKE rather
                    ' than =.
                    If TypeOf sqlParam.Value Is String Then
                        asLikeSQL.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] LIKE " & sqlParam.ParameterName)
                    Else
                        asLikeSQL.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] = " & sqlParam.ParameterName)
                    End If

                Next sqlParam

                If asLikeSQL.Count > 0 Then strSQL &= " WHERE " & Join(asLikeSQL.ToArray, " AND ")
                ' The sort is added after the WHERE; with no parameters, the text is the full
                ' SELECT followed by ORDER BY and strOrderBy.
                strSQL = strSQL & " ORDER BY " & strOrderBy

                Using sqlCmd As New SqlCommand(strSQL, scConnection)

                    sqlCmd.CommandTimeout = 5
                    sqlCmd.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(sqlCmd)

                        sdaAdapter.Fill(dsDataSet, _TABLE_NAME)

                    End Using

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                trace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Fill: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Reads the rows with the given POSKitItemExcludeID on the caller's connection, without a
    ''' transaction and unsorted.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal guidPOSKitItemExcludeID As System.Guid)

        Using trace As New TraceObject()
            Try
                Const _TABLE_NAME As String = "POSKitItemExclude"

                Dim strSQL As String

                ' Setup the SQL clause
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude] WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID"

                Using sqlCmd As New SqlCommand(strSQL, scConnection)

                    sqlCmd.CommandTimeout = 5
                    ' Only this single named parameter is added, matching the one placeholder in
                    ' the fixed WHERE.
                    sqlCmd.Parameters.AddWithValue("@POSKitItemExcludeID", guidPOSKitItemExcludeID)

                    Using sdaAdapter As New SqlDataAdapter(sqlCmd)

                        sdaAdapter.Fill(dsDataSet, _TABLE_NAME)

                    End Using

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                trace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Fill: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Performs the Guid lookup on the caller's connection with strOrderBy appended. It has no
    ''' transaction argument, so it cannot run while that connection has a pending local
    ''' transaction.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal guidPOSKitItemExcludeID As System.Guid)

        Using trace As New TraceObject()
            Try
                Const _TABLE_NAME As String = "POSKitItemExclude"

                Dim strSQL As String

                ' Setup the SQL clause
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude] WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID ORDER BY " & strOrderBy

                Using sqlCmd As New SqlCommand(strSQL, scConnection)

                    sqlCmd.CommandTimeout = 5
                    ' The ID is bound by parameter; only strOrderBy is spliced into the text.
                    sqlCmd.Parameters.AddWithValue("@POSKitItemExcludeID", guidPOSKitItemExcludeID)

                    Using sdaAdapter As New SqlDataAdapter(sqlCmd)

                        sdaAdapter.Fill(dsDataSet, _TABLE_NAME)

                    End Using

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                trace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Fill: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Reads every row, unsorted, on the caller's connection inside stTransaction. SqlClient
    ''' requires the command to be enlisted when the connection has a pending local transaction, and
    ''' the transaction must belong to scConnection. Nothing here commits or rolls back, so the
    ''' transaction's outcome stays with the caller.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)

        Using trace As New TraceObject()
            Try
                Const _TABLE_NAME As String = "POSKitItemExclude"

                Dim strSQL As String

                ' Setup the SQL clause
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"

                ' Enlisting the command in stTransaction lets the read see changes the same
                ' transaction has already made but not yet committed.
                Using sqlCmd As New SqlCommand(strSQL, scConnection, stTransaction)

                    sqlCmd.CommandTimeout = 5

                    Using sdaAdapter As New SqlDataAdapter(sqlCmd)

                        sdaAdapter.Fill(dsDataSet, _TABLE_NAME)

                    End Using

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                trace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Fill: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Reads every row inside the caller's transaction, sorted by strOrderBy. A failure here is
    ''' rethrown and does not roll the transaction back by itself.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)

        Using trace As New TraceObject()
            Try
                Const _TABLE_NAME As String = "POSKitItemExclude"

                Dim strSQL As String

                ' Setup the SQL clause
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude] ORDER BY " & strOrderBy

                ' The command runs inside the caller's transaction, as in the unsorted transaction
                ' overload.
                Using sqlCmd As New SqlCommand(strSQL, scConnection, stTransaction)

                    sqlCmd.CommandTimeout = 5

                    Using sdaAdapter As New SqlDataAdapter(sqlCmd)

                        sdaAdapter.Fill(dsDataSet, _TABLE_NAME)

                    End Using

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                trace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Fill: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Applies the exact-match parameter filter inside the caller's transaction. It builds the same
    ''' WHERE as the Fill that takes a connection and parameters.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

        Using trace As New TraceObject()
            Try
                Const _TABLE_NAME As String = "POSKitItemExclude"

                Dim strSQL As String
                Dim asWhereSQL As New List(Of String)

                ' Setup the SQL clause
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"

                ' Setup the parameter details
                For Each sqlParam As SqlParameter In aspParams

                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If

                    ' Every parameter becomes an equality condition on the column named after it.
                    asWhereSQL.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] = " & sqlParam.ParameterName)

                Next sqlParam

                If asWhereSQL.Count > 0 Then strSQL &= " WHERE " & Join(asWhereSQL.ToArray, " AND ")

                Using sqlCmd As New SqlCommand(strSQL, scConnection, stTransaction)

                    sqlCmd.CommandTimeout = 5
                    ' The parameters are bound after validation, to a command already enlisted in
                    ' stTransaction.
                    sqlCmd.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(sqlCmd)

                        sdaAdapter.Fill(dsDataSet, _TABLE_NAME)

                    End Using

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                trace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Fill: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Applies the exact-match filter and ORDER BY inside the caller's transaction. It combines the
    ''' clause building of the sorted parameter overload with transaction enlistment.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

        Using trace As New TraceObject()
            Try
                Const _TABLE_NAME As String = "POSKitItemExclude"

                Dim strSQL As String
                Dim asWhereSQL As New List(Of String)

                ' Setup the SQL clause
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"

                ' Setup the parameter details
                For Each sqlParam As SqlParameter In aspParams

                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If

                    asWhereSQL.Add("[" & sqlParam.ParameterName.Trim("@"c) & "] = " & sqlParam.ParameterName)

                Next sqlParam

                If asWhereSQL.Count > 0 Then strSQL &= " WHERE " & Join(asWhereSQL.ToArray, " AND ")
                ' With no parameters this reduces to the full-table read, sorted, within the
                ' transaction.
                strSQL = strSQL & " ORDER BY " & strOrderBy

                Using sqlCmd As New SqlCommand(strSQL, scConnection, stTransaction)

                    sqlCmd.CommandTimeout = 5
                    ' Each caller parameter must be free of any other command's collection when it
                    ' is added here.
                    sqlCmd.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(sqlCmd)

                        sdaAdapter.Fill(dsDataSet, _TABLE_NAME)

                    End Using

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                trace.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPOSKitItemExclude.Fill: Error retrieving data from table ""POSKitItemExclude"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

End Class

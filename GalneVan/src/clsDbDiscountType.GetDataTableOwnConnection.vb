' Reads rows from the DiscountType table on SQL Server and returns them as a typed
' clsDrDiscountType row, a clsDtDiscountType table or a clsDsDiscountType data set. Every function
' builds one SELECT of the same five columns. Some add a WHERE clause built from SqlParameter
' names, and some append caller-supplied ORDER BY text. Each function then opens its own
' connection from modGlobals.g_strConnectionString, fills through a SqlDataAdapter and closes the
' connection before returning. Apart from that shared connection string no state is kept, so the
' functions can be called in any order. Failures are passed to a modPerformance.TraceObject and
' rethrown as ApplicationException with the original attached, except ThreadAbortException, which
' passes through unchanged.
Option Explicit On
Option Strict On
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbDiscountType

#Region " Public Functions and Subs - Database Layer Interface "
#Region " Select database functions "
#Region " Populate a DataRow object "
    ''' <summary>
    ''' Retrieve a single row of data from the <see cref="DiscountType"></see> table. 
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDrDiscountType
        ' The trace object spans the whole call, including the Return, so it is disposed only
        ' after the result is settled; its Exception method receives each failure before the
        ' failure is rethrown.
        Using trace As New modPerformance.TraceObject
            ' Stays Nothing when no row matches, which is how callers see "not found"; an error
            ' never yields Nothing because both Catch blocks rethrow.
            Dim drData As clsDrDiscountType = Nothing
            Try
                ' Populate a new data table and return the first row if one exists.
                Dim lstrWhereClause As New List(Of String)
                Dim lstrSqlCmd As String = String.Empty
                ' The column list is fixed and repeated in every function of this class, so a
                ' column added to the table must be added to each SELECT here before these
                ' functions read its value.
                lstrSqlCmd = "SELECT " & _
                                "[fldDiscountTypeID], " & _
                                "[fldDiscountTypeDescription], " & _
                                "[fldDiscountTypeActive], " & _
                                "[fldDiscountTypePercentage], " & _
                                "[DiscountTypeManagerOnly] " & _
                             "FROM [DiscountType]"

                ' Each parameter becomes one equality condition whose column is the parameter
                ' name. Passing no parameters leaves the query unfiltered, so the first row of the
                ' whole table comes back.
                For Each sqlParam As SqlParameter In aspParams
                    ' The check raises inside the Try, so the general Catch below wraps it. The
                    ' caller therefore sees this message behind the "Error retrieving data"
                    ' prefix, not on its own.
                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If
                    ' Trim strips '@' from both ends of the name, so "@fldDiscountTypeActive"
                    ' yields "[fldDiscountTypeActive] = @fldDiscountTypeActive". The name must
                    ' equal a column name exactly, including DiscountTypeManagerOnly, which has no
                    ' fld prefix.
                    lstrWhereClause.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & sqlParam.ParameterName)
                Next
                ' Conditions are joined with AND. Two parameters with the same name give a
                ' repeated condition and a repeated parameter declaration, which the server
                ' rejects; that error arrives wrapped as ApplicationException.
                If lstrWhereClause.Count > 0 Then
                    lstrSqlCmd &= " WHERE " & Join(lstrWhereClause.ToArray(), " AND ")
                End If
                ' Open connection to database.
                Using sqlcon As New SqlConnection(modGlobals.g_strConnectionString)
                    ' Fill leaves an already open connection open, so it stays open across the
                    ' command. The Using releases it even if Fill throws, and Close is also called
                    ' on the normal path.
                    sqlcon.Open()
                    Using sqlcmd As New SqlCommand(lstrSqlCmd, sqlcon)
                        ' The value is in seconds; a query still running after 60 seconds fails
                        ' with a timeout, which the general Catch wraps.
                        sqlcmd.CommandTimeout = 60
                        ' The caller's own SqlParameter objects are attached to this command. A
                        ' SqlParameter can belong to only one parameter collection at a time, so
                        ' callers pass new objects rather than ones already attached to another
                        ' command.
                        sqlcmd.Parameters.AddRange(aspParams)
                        Using sqlda As New SqlDataAdapter(sqlcmd)
                            Using dtData As New clsDtDiscountType
                                ' Fill maps the result columns onto the typed table's columns by
                                ' name, which is why the SELECT uses the exact column names.
                                sqlda.Fill(dtData)
                                If dtData.Rows.Count > 0 Then
                                    ' Only the first row is kept, even when several match. Without
                                    ' ORDER BY its position is whatever order the server returns.
                                    ' The cast works only because clsDtDiscountType creates its
                                    ' rows as clsDrDiscountType.
                                    drData = CType(dtData.Rows(0), clsDrDiscountType)
                                End If
                            End Using
                        End Using
                    End Using
                    sqlcon.Close()
                End Using
            Catch threadEx As Threading.ThreadAbortException
                ' This Catch must stay above the general one, or Catch ex As Exception would take
                ' the abort and wrap it. The bare Throw rethrows the original exception with its
                ' stack.
                trace.Exception(threadEx)
                ' Do not convert the ThreadAbortException.
                Throw
            Catch ex As Exception
                ' Every other failure, including the missing-'@' check above and timeouts, is
                ' recorded and then wrapped. The original stays reachable through InnerException.
                trace.Exception(ex)
                ' Convert database exceptions to application exceptions.

                Throw New ApplicationException("clsDbDiscountType.GetDataRow: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
            End Try
            ' Reached only when the Try completed normally. It returns either the first matching
            ' row or Nothing.
            Return drData
        End Using
    End Function

    ''' <summary>
    ''' Same query building as the parameter form of GetDataRow, except that string-valued
    ''' parameters are matched with LIKE, so the caller controls wildcards in the value.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDrDiscountType
        Using trace As New modPerformance.TraceObject
            Dim drData As clsDrDiscountType = Nothing
            Try
                ' Populate a new data table and return the first row if one exists.
                Dim lstrWhereClause As New List(Of String)
                Dim lstrSqlCmd As String = String.Empty

                lstrSqlCmd = "SELECT " & _
                                "[fldDiscountTypeID], " & _
                                "[fldDiscountTypeDescription], " & _
                                "[fldDiscountTypeActive], " & _
                                "[fldDiscountTypePercentage], " & _
                                "[DiscountTypeManagerOnly] " & _
                             "FROM [DiscountType]"

                For Each sqlParam As SqlParameter In aspParams
                    ' As in GetDataRow, this exception is raised inside the Try and reaches the
                    ' caller wrapped by the general Catch.
                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If
                    ' The branch follows the runtime type of Value. A String such as "Staff%"
                    ' gives "[fldDiscountTypeDescription] LIKE @fldDiscountTypeDescription", with
                    ' % and _ in the value acting as wildcards. Numbers, Booleans and DBNull take
                    ' the equality branch.
                    If TypeOf sqlParam.Value Is String Then
                        lstrWhereClause.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sqlParam.ParameterName)
                    Else
                        ' A DBNull value lands here as "= @name", which under the server's default
                        ' ANSI_NULLS setting matches no row.
                        lstrWhereClause.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & sqlParam.ParameterName)
                    End If
                Next
                If lstrWhereClause.Count > 0 Then
                    lstrSqlCmd &= " WHERE " & Join(lstrWhereClause.ToArray(), " AND ")
                End If
                ' Open connection to database.
                Using sqlcon As New SqlConnection(modGlobals.g_strConnectionString)
                    sqlcon.Open()
                    Using sqlcmd As New SqlCommand(lstrSqlCmd, sqlcon)
                        sqlcmd.CommandTimeout = 60
                        ' The same parameter objects supply both the column names above and the
                        ' values here, so name and value cannot drift apart.
                        sqlcmd.Parameters.AddRange(aspParams)
                        Using sqlda As New SqlDataAdapter(sqlcmd)
                            Using dtData As New clsDtDiscountType
                                sqlda.Fill(dtData)
                                If dtData.Rows.Count > 0 Then
                                    ' When a pattern such as "%" matches many rows, which one is
                                    ' first is not fixed without ORDER BY.
                                    drData = CType(dtData.Rows(0), clsDrDiscountType)
                                End If
                            End Using
                        End Using
                    End Using
                    sqlcon.Close()
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trace.Exception(threadEx)
                ' Do not convert the ThreadAbortException.
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Convert database exceptions to application exceptions.

                Throw New ApplicationException("clsDbDiscountType.GetDataRow: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
            End Try
            ' Nothing when no row fits the combined pattern and equality conditions.
            Return drData
        End Using
    End Function

    ''' <summary>
    ''' Fixed-column form of the lookup by fldDiscountTypeID. The SQL text never depends on caller
    ''' input, so no '@' check is needed.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal lngfldDiscountTypeID As Long) As clsDrDiscountType
        Using trace As New modPerformance.TraceObject
            Dim drData As clsDrDiscountType = Nothing
            Try
                ' The ID is compared through a parameter rather than pasted into the text, so it
                ' travels as a typed value.
                Dim lstrSqlCmd As String = "SELECT " & _
                    "[fldDiscountTypeID], " & _
                    "[fldDiscountTypeDescription], " & _
                    "[fldDiscountTypeActive], " & _
                    "[fldDiscountTypePercentage], " & _
                    "[DiscountTypeManagerOnly] " & _
                 "FROM [DiscountType] WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

                ' Open connection to database.
                Using sqlcon As New SqlConnection(modGlobals.g_strConnectionString)
                    sqlcon.Open()
                    Using sqlcmd As New SqlCommand(lstrSqlCmd, sqlcon)
                        sqlcmd.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the .NET Long, giving a bigint
                        ' parameter for the comparison.
                        sqlcmd.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)
                        Using sqlda As New SqlDataAdapter(sqlcmd)
                            Using dtData As New clsDtDiscountType
                                sqlda.Fill(dtData)
                                If dtData.Rows.Count > 0 Then
                                    ' If several rows share the ID, only the first returned by the
                                    ' server is kept.
                                    drData = CType(dtData.Rows(0), clsDrDiscountType)
                                End If
                            End Using
                        End Using
                    End Using
                    sqlcon.Close()
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trace.Exception(threadEx)
                ' Do not convert the ThreadAbortException.
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Convert database exceptions to application exceptions.

                Throw New ApplicationException("clsDbDiscountType.GetDataRow: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
            End Try
            ' Nothing when no row has this ID.
            Return drData
        End Using
    End Function
#End Region
#Region " Populate a DataTable object "
    ''' <summary>
    ''' Returns every row of the table, unfiltered and in no stated order.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtDiscountType
        Using trace As New modPerformance.TraceObject
            ' Left unassigned here: it is set just before Fill, and every path that skips that
            ' assignment ends in a rethrow, so the Return below never sees it unset.
            Dim dtData As clsDtDiscountType
            Try
                Dim strSqlCmd As String = "SELECT " & _
                    "[fldDiscountTypeID], " & _
                    "[fldDiscountTypeDescription], " & _
                    "[fldDiscountTypeActive], " & _
                    "[fldDiscountTypePercentage], " & _
                    "[DiscountTypeManagerOnly] " & _
                 "FROM [DiscountType]"

                ' Open connection to database.
                Using sqlcon As New SqlConnection(modGlobals.g_strConnectionString)
                    sqlcon.Open()
                    Using sqlcmd As New SqlCommand(strSqlCmd, sqlcon)
                        sqlcmd.CommandTimeout = 60
                        Using sqlda As New SqlDataAdapter(sqlcmd)
                            ' Created inside the adapter's Using but deliberately not disposed,
                            ' because it is the return value and the caller owns it.
                            dtData = New clsDtDiscountType
                            ' With zero rows the result is an empty table, never Nothing.
                            sqlda.Fill(dtData)
                        End Using
                    End Using
                    sqlcon.Close()
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trace.Exception(threadEx)
                ' Do not convert the ThreadAbortException.
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Convert database exceptions to application exceptions.

                Throw New ApplicationException("clsDbDiscountType.GetDataTable: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
            End Try
            ' The caller receives a filled, connection-free table; later changes to it do not
            ' touch the database unless other code writes them back.
            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' strOrderBy goes into the SQL text unchanged, not as a parameter, so it must be a valid
    ''' ORDER BY list such as "[fldDiscountTypeDescription] DESC".
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtDiscountType
        ' Same trace wrapper as the other functions, so sorting failures are recorded the same
        ' way.
        Using trace As New modPerformance.TraceObject
            Dim dtData As clsDtDiscountType
            Try
                ' An empty or Nothing strOrderBy becomes "ORDER BY (SELECT NULL)", which is valid
                ' but imposes no order, so the statement needs no separate branch. Passing
                ' "[fldDiscountTypePercentage] DESC" instead returns rows from the highest
                ' percentage down.
                Dim strSqlCmd As String = "SELECT " & _
                    "[fldDiscountTypeID], " & _
                    "[fldDiscountTypeDescription], " & _
                    "[fldDiscountTypeActive], " & _
                    "[fldDiscountTypePercentage], " & _
                    "[DiscountTypeManagerOnly] " & _
                 "FROM [DiscountType] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Open connection to database.
                Using sqlcon As New SqlConnection(modGlobals.g_strConnectionString)
                    sqlcon.Open()
                    Using sqlcmd As New SqlCommand(strSqlCmd, sqlcon)
                        sqlcmd.CommandTimeout = 60
                        Using sqlda As New SqlDataAdapter(sqlcmd)
                            dtData = New clsDtDiscountType
                            ' Fill adds rows in the order the reader delivers them, so the table
                            ' keeps the ORDER BY sequence.
                            sqlda.Fill(dtData)
                        End Using
                    End Using
                    sqlcon.Close()
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trace.Exception(threadEx)
                ' Do not convert the ThreadAbortException.
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Convert database exceptions to application exceptions.

                Throw New ApplicationException("clsDbDiscountType.GetDataTable: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
            End Try
            ' Assigned on every normal path; an exception above never reaches this Return.
            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' Uses the same WHERE building as the parameter form of GetDataRow, but returns every matching
    ''' row instead of the first.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As clsDtDiscountType
        Using trace As New modPerformance.TraceObject
            Dim dtData As clsDtDiscountType
            Try
                Dim lstrWhereClause As New List(Of String)
                Dim lstrSqlCmd As String = String.Empty
                lstrSqlCmd = "SELECT " & _
                    "[fldDiscountTypeID], " & _
                    "[fldDiscountTypeDescription], " & _
                    "[fldDiscountTypeActive], " & _
                    "[fldDiscountTypePercentage], " & _
                    "[DiscountTypeManagerOnly] " & _
                 "FROM [DiscountType]"

                ' For example, New SqlParameter("@fldDiscountTypeActive", True) returns the rows
                ' where that column is true. Adding "@DiscountTypeManagerOnly" narrows the result
                ' further, because conditions are joined with AND.
                For Each sqlParam As SqlParameter In aspParams
                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If
                    lstrWhereClause.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & sqlParam.ParameterName)
                Next
                ' With an empty ParamArray the statement stays unfiltered, giving the same rows as
                ' the parameterless GetDataTable.
                If lstrWhereClause.Count > 0 Then
                    lstrSqlCmd &= " WHERE " & Join(lstrWhereClause.ToArray(), " AND ")
                End If
                ' Open connection to database.
                Using sqlcon As New SqlConnection(modGlobals.g_strConnectionString)
                    sqlcon.Open()
                    Using sqlcmd As New SqlCommand(lstrSqlCmd, sqlcon)
                        sqlcmd.CommandTimeout = 60
                        ' Names in the SQL text and in the collection come from the same objects,
                        ' so every placeholder has a matching value.
                        sqlcmd.Parameters.AddRange(aspParams)
                        Using sqlda As New SqlDataAdapter(sqlcmd)
                            dtData = New clsDtDiscountType
                            ' Zero matches give an empty table rather than Nothing.
                            sqlda.Fill(dtData)
                        End Using
                    End Using
                    sqlcon.Close()
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trace.Exception(threadEx)
                ' Do not convert the ThreadAbortException.
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Convert database exceptions to application exceptions.

                Throw New ApplicationException("clsDbDiscountType.GetDataTable: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
            End Try
            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' Combines the equality filter with raw ORDER BY text; strOrderBy is inserted unchanged, as in
    ''' the single-argument GetDataTableSort.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtDiscountType
        Using trace As New modPerformance.TraceObject
            Dim dtData As clsDtDiscountType
            Try
                Dim lstrWhereClause As New List(Of String)
                Dim lstrSqlCmd As String = String.Empty
                lstrSqlCmd = "SELECT " & _
                    "[fldDiscountTypeID], " & _
                    "[fldDiscountTypeDescription], " & _
                    "[fldDiscountTypeActive], " & _
                    "[fldDiscountTypePercentage], " & _
                    "[DiscountTypeManagerOnly] " & _
                 "FROM [DiscountType]"

                For Each sqlParam As SqlParameter In aspParams
                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If
                    ' Conditions are collected first, so the WHERE clause can be added once before
                    ' ORDER BY.
                    lstrWhereClause.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & sqlParam.ParameterName)
                Next
                If lstrWhereClause.Count > 0 Then
                    lstrSqlCmd &= " WHERE " & Join(lstrWhereClause.ToArray(), " AND ")
                End If
                ' ORDER BY must follow WHERE, so it is appended last. With
                ' "[fldDiscountTypeDescription]" and @fldDiscountTypeActive = True, the text ends
                ' "WHERE [fldDiscountTypeActive] = @fldDiscountTypeActive ORDER BY
                ' [fldDiscountTypeDescription]". Empty order text falls back to (SELECT NULL).
                lstrSqlCmd &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                ' Open connection to database.
                Using sqlcon As New SqlConnection(modGlobals.g_strConnectionString)
                    sqlcon.Open()
                    Using sqlcmd As New SqlCommand(lstrSqlCmd, sqlcon)
                        sqlcmd.CommandTimeout = 60
                        sqlcmd.Parameters.AddRange(aspParams)
                        Using sqlda As New SqlDataAdapter(sqlcmd)
                            dtData = New clsDtDiscountType
                            ' Rows arrive already filtered and sorted by the server.
                            sqlda.Fill(dtData)
                        End Using
                    End Using
                    sqlcon.Close()
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trace.Exception(threadEx)
                ' Do not convert the ThreadAbortException.
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Convert database exceptions to application exceptions.

                Throw New ApplicationException("clsDbDiscountType.GetDataTable: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
            End Try
            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' LIKE-matching counterpart of the parameter form of GetDataTable, returning every row that
    ''' fits.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As clsDtDiscountType
        Using trace As New modPerformance.TraceObject
            Dim dtData As clsDtDiscountType
            Try
                Dim lstrWhereClause As New List(Of String)
                Dim lstrSqlCmd As String = String.Empty
                lstrSqlCmd = "SELECT " & _
                    "[fldDiscountTypeID], " & _
                    "[fldDiscountTypeDescription], " & _
                    "[fldDiscountTypeActive], " & _
                    "[fldDiscountTypePercentage], " & _
                    "[DiscountTypeManagerOnly] " & _
                 "FROM [DiscountType]"

                For Each sqlParam As SqlParameter In aspParams
                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If
                    ' Parameters may be mixed. "%Staff%" for "@fldDiscountTypeDescription" plus
                    ' True for "@fldDiscountTypeActive" yields "[fldDiscountTypeDescription] LIKE
                    ' @fldDiscountTypeDescription AND [fldDiscountTypeActive] =
                    ' @fldDiscountTypeActive".
                    If TypeOf sqlParam.Value Is String Then
                        lstrWhereClause.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sqlParam.ParameterName)
                    Else
                        lstrWhereClause.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & sqlParam.ParameterName)
                    End If
                Next
                If lstrWhereClause.Count > 0 Then
                    lstrSqlCmd &= " WHERE " & Join(lstrWhereClause.ToArray(), " AND ")
                End If
                ' Open connection to database.
                Using sqlcon As New SqlConnection(modGlobals.g_strConnectionString)
                    sqlcon.Open()
                    Using sqlcmd As New SqlCommand(lstrSqlCmd, sqlcon)
                        sqlcmd.CommandTimeout = 60
                        sqlcmd.Parameters.AddRange(aspParams)
                        Using sqlda As New SqlDataAdapter(sqlcmd)
                            dtData = New clsDtDiscountType
                            ' A pattern that matches nothing leaves the table empty, not Nothing.
                            sqlda.Fill(dtData)
                        End Using
                    End Using
                    sqlcon.Close()
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trace.Exception(threadEx)
                ' Do not convert the ThreadAbortException.
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Convert database exceptions to application exceptions.

                Throw New ApplicationException("clsDbDiscountType.GetDataTable: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
            End Try
            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' Adds raw ORDER BY text to the LIKE filter of GetDataTableLike.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtDiscountType
        Using trace As New modPerformance.TraceObject
            Dim dtData As clsDtDiscountType
            Try
                Dim lstrWhereClause As New List(Of String)
                Dim lstrSqlCmd As String = String.Empty
                lstrSqlCmd = "SELECT " & _
                    "[fldDiscountTypeID], " & _
                    "[fldDiscountTypeDescription], " & _
                    "[fldDiscountTypeActive], " & _
                    "[fldDiscountTypePercentage], " & _
                    "[DiscountTypeManagerOnly] " & _
                 "FROM [DiscountType]"

                For Each sqlParam As SqlParameter In aspParams
                    If Not sqlParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sqlParam.ParameterName)
                    End If
                    ' A string value without % or _ still uses LIKE, which then matches the whole
                    ' value literally.
                    If TypeOf sqlParam.Value Is String Then
                        lstrWhereClause.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & sqlParam.ParameterName)
                    Else
                        lstrWhereClause.Add("[" & sqlParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & sqlParam.ParameterName)
                    End If
                Next
                If lstrWhereClause.Count > 0 Then
                    lstrSqlCmd &= " WHERE " & Join(lstrWhereClause.ToArray(), " AND ")
                End If
                ' Appended after the WHERE clause, so the sort applies only to the rows that
                ' passed the pattern and equality conditions.
                lstrSqlCmd &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                ' Open connection to database.
                Using sqlcon As New SqlConnection(modGlobals.g_strConnectionString)
                    sqlcon.Open()
                    Using sqlcmd As New SqlCommand(lstrSqlCmd, sqlcon)
                        sqlcmd.CommandTimeout = 60
                        sqlcmd.Parameters.AddRange(aspParams)
                        Using sqlda As New SqlDataAdapter(sqlcmd)
                            dtData = New clsDtDiscountType
                            ' Both the parameters and the ORDER BY text are fixed before this
                            ' call, so the table receives rows already filtered and ordered.
                            sqlda.Fill(dtData)
                        End Using
                    End Using
                    sqlcon.Close()
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trace.Exception(threadEx)
                ' Do not convert the ThreadAbortException.
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Convert database exceptions to application exceptions.

                Throw New ApplicationException("clsDbDiscountType.GetDataTable: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
            End Try
            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' Returns the rows with the given ID as a table rather than a single row; an ID no row has
    ''' gives an empty table.
    ''' </summary>
    Friend Shared Function GetDataTable(lngfldDiscountTypeID As Long) As clsDtDiscountType
        Using trace As New modPerformance.TraceObject
            Dim dtData As clsDtDiscountType
            Try
                Dim strSqlCmd As String = "SELECT " & _
                    "[fldDiscountTypeID], " & _
                    "[fldDiscountTypeDescription], " & _
                    "[fldDiscountTypeActive], " & _
                    "[fldDiscountTypePercentage], " & _
                    "[DiscountTypeManagerOnly] " & _
                 "FROM [DiscountType] WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

                ' Open connection to database.
                Using sqlcon As New SqlConnection(modGlobals.g_strConnectionString)
                    sqlcon.Open()
                    Using sqlcmd As New SqlCommand(strSqlCmd, sqlcon)
                        sqlcmd.CommandTimeout = 60
                        ' A Long value becomes a bigint parameter, matching the lookup in
                        ' GetDataRow by ID.
                        sqlcmd.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)
                        Using sqlda As New SqlDataAdapter(sqlcmd)
                            dtData = New clsDtDiscountType
                            sqlda.Fill(dtData)
                        End Using
                    End Using
                    sqlcon.Close()
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trace.Exception(threadEx)
                ' Do not convert the ThreadAbortException.
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Convert database exceptions to application exceptions.

                Throw New ApplicationException("clsDbDiscountType.GetDataTable: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
            End Try
            ' Unlike the GetDataRow lookup, a missing ID shows up as Rows.Count = 0, not as
            ' Nothing.
            Return dtData
        End Using
    End Function

    ''' <summary>
    ''' Filters by ID and then applies raw ORDER BY text, which only changes the result when more
    ''' than one row shares the ID.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal lngfldDiscountTypeID As Long) As clsDtDiscountType
        Using trace As New modPerformance.TraceObject
            Dim dtData As clsDtDiscountType
            Try
                ' The ORDER BY text is added after the fixed WHERE; empty or Nothing strOrderBy
                ' falls back to (SELECT NULL), as elsewhere.
                Dim strSqlCmd As String = "SELECT " & _
                    "[fldDiscountTypeID], " & _
                    "[fldDiscountTypeDescription], " & _
                    "[fldDiscountTypeActive], " & _
                    "[fldDiscountTypePercentage], " & _
                    "[DiscountTypeManagerOnly] " & _
                 "FROM [DiscountType] WHERE [fldDiscountTypeID] = @fldDiscountTypeID" & _
                 " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Open connection to database.
                Using sqlcon As New SqlConnection(modGlobals.g_strConnectionString)
                    sqlcon.Open()
                    Using sqlcmd As New SqlCommand(strSqlCmd, sqlcon)
                        sqlcmd.CommandTimeout = 60
                        ' Only the ID is parameterised; strOrderBy is already part of the SQL
                        ' text.
                        sqlcmd.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)
                        Using sqlda As New SqlDataAdapter(sqlcmd)
                            dtData = New clsDtDiscountType
                            sqlda.Fill(dtData)
                        End Using
                    End Using
                    sqlcon.Close()
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trace.Exception(threadEx)
                ' Do not convert the ThreadAbortException.
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Convert database exceptions to application exceptions.

                Throw New ApplicationException("clsDbDiscountType.GetDataTable: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
            End Try
            ' Assigned on every normal path, as in the other table functions.
            Return dtData
        End Using
    End Function
#End Region
#Region " Populate a DataSet object "
    ''' <summary>
    ''' Returns the whole table inside the typed data set clsDsDiscountType instead of a standalone
    ''' table.
    ''' </summary>
    Friend Shared Function GetDataSet() As clsDsDiscountType
        Using trace As New modPerformance.TraceObject
            Dim dsData As clsDsDiscountType
            Try
                Dim strSqlCmd As String = "SELECT " & _
                    "[fldDiscountTypeID], " & _
                    "[fldDiscountTypeDescription], " & _
                    "[fldDiscountTypeActive], " & _
                    "[fldDiscountTypePercentage], " & _
                    "[DiscountTypeManagerOnly] " & _
                 "FROM [DiscountType]"

                ' Open connection to database.
                Using sqlcon As New SqlConnection(modGlobals.g_strConnectionString)
                    sqlcon.Open()
                    Using sqlcmd As New SqlCommand(strSqlCmd, sqlcon)
                        sqlcmd.CommandTimeout = 60
                        Using sqlda As New SqlDataAdapter(sqlcmd)
                            ' A new data set is created on each call, so the caller owns it and no
                            ' earlier result is reused.
                            dsData = New clsDsDiscountType
                            ' Fill(DataSet, String) puts the rows into the data set's table named
                            ' "DiscountType", creating a table with that name if the data set has
                            ' none. Rows reach a predefined table only if it carries exactly this
                            ' name.
                            sqlda.Fill(dsData, "DiscountType")
                        End Using
                    End Using
                    sqlcon.Close()
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trace.Exception(threadEx)
                ' Do not convert the ThreadAbortException.
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Convert database exceptions to application exceptions.

                Throw New ApplicationException("clsDbDiscountType.GetDataSet: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
            End Try
            ' Reached only after Fill succeeded; any failure above was rethrown as
            ' ApplicationException.
            Return dsData
        End Using
    End Function

    ''' <summary>
    ''' Data set counterpart of the single-argument GetDataTableSort, with the same unchanged
    ''' insertion of strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsDiscountType
        Using trace As New modPerformance.TraceObject
            Dim dsData As clsDsDiscountType
            Try
                ' Empty or Nothing strOrderBy gives "ORDER BY (SELECT NULL)", so the rows come in
                ' no particular order, as in GetDataSet.
                Dim strSqlCmd As String = "SELECT " & _
                    "[fldDiscountTypeID], " & _
                    "[fldDiscountTypeDescription], " & _
                    "[fldDiscountTypeActive], " & _
                    "[fldDiscountTypePercentage], " & _
                    "[DiscountTypeManagerOnly] " & _
                 "FROM [DiscountType] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Open connection to database.
                Using sqlcon As New SqlConnection(modGlobals.g_strConnectionString)
                    sqlcon.Open()
                    Using sqlcmd As New SqlCommand(strSqlCmd, sqlcon)
                        sqlcmd.CommandTimeout = 60
                        Using sqlda As New SqlDataAdapter(sqlcmd)
                            dsData = New clsDsDiscountType
                            ' The rows land in the "DiscountType" table of the data set, in the
                            ' sequence the ORDER BY produced.
                            sqlda.Fill(dsData, "DiscountType")
                        End Using
                    End Using
                    sqlcon.Close()
                End Using
            Catch threadEx As Threading.ThreadAbortException
                trace.Exception(threadEx)
                ' Do not convert the ThreadAbortException.
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Convert database exceptions to application exceptions.

                Throw New ApplicationException("clsDbDiscountType.GetDataSet: Error retrieving data from table ""DiscountType"": " & ex.Message, ex)
            End Try
            ' The returned data set holds one filled table and no open connection.
            Return dsData
        End Using
    End Function

#End Region
#End Region
#End Region

End Class

' Reads rows from the OPERATOR table through a caller-supplied connection and transaction, and
' returns them as a single typed row, a typed table or a typed data set. Every method selects the
' same ten columns and sets a five-second command timeout. The methods differ only in their filter
' (none, one operator code, or clauses built from caller parameters) and in an optional ORDER BY
' suffix. Each body runs inside a trace object that is handed any exception. After that, thread
' aborts are rethrown unchanged and all other errors are wrapped in an ApplicationException.
Partial Public NotInheritable Class clsDbOPERATOR
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal shtfldOperatorCode As Int16) As clsDrOPERATOR
        Using spl As New modPerformance.TraceObject
            ' Stays Nothing unless the fill finds a row, so an unknown code reaches the caller as
            ' Nothing rather than as an exception.
            Dim drOPERATOR As clsDrOPERATOR = Nothing
            Try
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR] WHERE [fldOperatorCode] = @fldOperatorCode"
                ' Passing the transaction enlists the command in it. SqlClient refuses to run a
                ' command on a connection that has a pending local transaction unless the
                ' command's Transaction is set.
                Using sqlcmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    ' The timeout is in seconds. A query blocked for longer, for example by locks
                    ' held elsewhere, fails, and the general catch below wraps that failure.
                    sqlcmd.CommandTimeout = 5
                    ' AddWithValue infers the SQL type from the Int16 argument, so the parameter
                    ' is sent as a smallint.
                    sqlcmd.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    Using sqldt As New SqlClient.SqlDataAdapter(sqlcmd)
                        Using dtOPERATOR As New clsDtOPERATOR
                            ' Fill matches result columns to the typed table's columns by name, so
                            ' the column list in the SELECT must keep those names.
                            sqldt.Fill(dtOPERATOR)
                            ' Only the first row is taken. If several rows share the code, the
                            ' others are ignored.
                            If dtOPERATOR.Rows.Count > 0 Then
                                drOPERATOR = dtOPERATOR.Rows(0)
                            End If
                        End Using
                    End Using
                End Using
            Catch thex As System.Threading.ThreadAbortException
                ' Thread aborts are recorded and rethrown as they are, so they never end up inside
                ' the ApplicationException wrapper used for other errors.
                spl.Exception(thex)
                Throw
            Catch ex As Exception
                spl.Exception(ex)
                ' Every other failure is wrapped here, keeping the original as InnerException and
                ' putting the method and table name before its message.
                Throw New ApplicationException("clsDbOPERATOR.GetDataRow: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)
            End Try
            ' Reached both when a row was found and when none was, so callers must test the result
            ' for Nothing.
            Return drOPERATOR
        End Using
    End Function
    ''' <summary>
    ''' Returns every OPERATOR row in a typed table. An empty table comes back as a table with zero
    ''' rows, never as Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDtOPERATOR
        Using spl As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"
                Using sqlcmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    sqlcmd.CommandTimeout = 5
                    Using sqldt As New SqlClient.SqlDataAdapter(sqlcmd)
                        ' Not placed in a Using as it is in GetDataRow, because the table itself
                        ' is handed to the caller.
                        Dim dtOPERATOR As New clsDtOPERATOR
                        sqldt.Fill(dtOPERATOR)
                        ' Returning from inside the Using blocks still disposes the adapter and
                        ' the command before control leaves the method.
                        Return dtOPERATOR
                    End Using
                End Using
            Catch thex As System.Threading.ThreadAbortException
                spl.Exception(thex)
                Throw
            Catch ex As Exception
                spl.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.GetDataTable: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Works like the parameterless GetDataTable but sorted. strOrderBy is placed after ORDER BY
    ''' exactly as given, so it must be valid SQL sort text, for example "[fldOperatorName] DESC".
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDtOPERATOR
        Using spl As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR] ORDER BY " & strOrderBy
                Using sqlcmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    sqlcmd.CommandTimeout = 5
                    Using sqldt As New SqlClient.SqlDataAdapter(sqlcmd)
                        Dim dtOPERATOR As New clsDtOPERATOR
                        sqldt.Fill(dtOPERATOR)
                        Return dtOPERATOR
                    End Using
                End Using
            Catch thex As System.Threading.ThreadAbortException
                spl.Exception(thex)
                Throw
            Catch ex As Exception
                spl.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.GetDataTable: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtOPERATOR
        Using spl As New modPerformance.TraceObject
            Try
                ' Collects one "column = parameter" clause per parameter, in the order given, to
                ' be joined with AND below.
                Dim asInsert As New List(Of String)
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"
                For Each spmParam As SqlClient.SqlParameter In aspParams
                    ' The name check runs before any SQL is built. Because it sits inside the Try,
                    ' a name such as "fldOperatorName" without '@' reaches the caller wrapped by
                    ' the general catch.
                    If Not spmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spmParam.ParameterName)
                    ' Trim strips '@' from both ends of the name, so "@fldOperatorCode" becomes
                    ' the bracketed column [fldOperatorCode].
                    asInsert.Add("[" & spmParam.ParameterName.Trim("@"c) & "] = " & spmParam.ParameterName)
                Next
                ' With no parameters the list is empty and no WHERE is added, so the query covers
                ' the whole table.
                If asInsert.Count > 0 Then strSQL &= " WHERE " & Join(asInsert.ToArray, " AND ")
                Using sqlcmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    sqlcmd.CommandTimeout = 5
                    ' The caller's parameter objects themselves are attached here. A SqlParameter
                    ' can belong to only one collection, so objects already added to another
                    ' command make this call throw.
                    sqlcmd.Parameters.AddRange(aspParams)
                    Using sqldt As New SqlClient.SqlDataAdapter(sqlcmd)
                        Dim dtOPERATOR As New clsDtOPERATOR
                        sqldt.Fill(dtOPERATOR)
                        Return dtOPERATOR
                    End Using
                End Using
            Catch thex As System.Threading.ThreadAbortException
                spl.Exception(thex)
                Throw
            Catch ex As Exception
                spl.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.GetDataTable: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Combines the parameter filter of GetDataTable with a sort. The ORDER BY text comes after the
    ''' WHERE clause, or straight after FROM when no parameters are passed.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtOPERATOR
        Using spl As New modPerformance.TraceObject
            Try
                Dim asInsert As New List(Of String)
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"
                For Each spmParam As SqlClient.SqlParameter In aspParams
                    If Not spmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spmParam.ParameterName)
                    asInsert.Add("[" & spmParam.ParameterName.Trim("@"c) & "] = " & spmParam.ParameterName)
                Next
                If asInsert.Count > 0 Then strSQL &= " WHERE " & Join(asInsert.ToArray, " AND ")
                ' Appended last so that the WHERE clause, when present, stays before the ORDER BY.
                strSQL &= " ORDER BY " & strOrderBy
                Using sqlcmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    sqlcmd.CommandTimeout = 5
                    ' The parameter names added here must match the placeholders written into the
                    ' WHERE clause above, and they do because both come from the same
                    ' ParameterName.
                    sqlcmd.Parameters.AddRange(aspParams)
                    Using sqldt As New SqlClient.SqlDataAdapter(sqlcmd)
                        Dim dtOPERATOR As New clsDtOPERATOR
                        sqldt.Fill(dtOPERATOR)
                        Return dtOPERATOR
                    End Using
                End Using
            Catch thex As System.Threading.ThreadAbortException
                spl.Exception(thex)
                Throw
            Catch ex As Exception
                spl.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.GetDataTable: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtOPERATOR
        Using spl As New modPerformance.TraceObject
            Try
                Dim asInsert As New List(Of String)
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"
                For Each spmParam As SqlClient.SqlParameter In aspParams
                    If Not spmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spmParam.ParameterName)
                    ' The choice depends on the runtime type of Value, not on the parameter's
                    ' SqlDbType. A string without wildcards therefore still acts as an exact
                    ' match, and a value of Nothing or DBNull takes the equality branch.
                    If TypeOf spmParam.Value Is String Then
                        asInsert.Add("[" & spmParam.ParameterName.Trim("@"c) & "] LIKE " & spmParam.ParameterName)
                    Else
                        asInsert.Add("[" & spmParam.ParameterName.Trim("@"c) & "] = " & spmParam.ParameterName)
                    End If
                Next
                ' Clauses are joined with AND only, so every parameter must match for a row to be
                ' returned.
                If asInsert.Count > 0 Then strSQL &= " WHERE " & Join(asInsert.ToArray, " AND ")
                Using sqlcmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    sqlcmd.CommandTimeout = 5
                    sqlcmd.Parameters.AddRange(aspParams)
                    Using sqldt As New SqlClient.SqlDataAdapter(sqlcmd)
                        Dim dtOPERATOR As New clsDtOPERATOR
                        sqldt.Fill(dtOPERATOR)
                        Return dtOPERATOR
                    End Using
                End Using
            Catch thex As System.Threading.ThreadAbortException
                spl.Exception(thex)
                Throw
            Catch ex As Exception
                spl.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.GetDataTable: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Uses the same filter rules as GetDataTableLike, with the caller's ORDER BY text added after
    ''' the WHERE clause.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtOPERATOR
        Using spl As New modPerformance.TraceObject
            Try
                Dim asInsert As New List(Of String)
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"
                For Each spmParam As SqlClient.SqlParameter In aspParams
                    If Not spmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spmParam.ParameterName)
                    ' Applies the same per-parameter choice between LIKE and equality as
                    ' GetDataTableLike, so both methods return the same rows and differ only in
                    ' their order.
                    If TypeOf spmParam.Value Is String Then
                        asInsert.Add("[" & spmParam.ParameterName.Trim("@"c) & "] LIKE " & spmParam.ParameterName)
                    Else
                        asInsert.Add("[" & spmParam.ParameterName.Trim("@"c) & "] = " & spmParam.ParameterName)
                    End If
                Next
                If asInsert.Count > 0 Then strSQL &= " WHERE " & Join(asInsert.ToArray, " AND ")
                ' Added after the WHERE clause is complete. With no parameters the statement
                ' becomes the plain SELECT followed by the ORDER BY.
                strSQL &= " ORDER BY " & strOrderBy
                Using sqlcmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    sqlcmd.CommandTimeout = 5
                    sqlcmd.Parameters.AddRange(aspParams)
                    Using sqldt As New SqlClient.SqlDataAdapter(sqlcmd)
                        Dim dtOPERATOR As New clsDtOPERATOR
                        sqldt.Fill(dtOPERATOR)
                        Return dtOPERATOR
                    End Using
                End Using
            Catch thex As System.Threading.ThreadAbortException
                spl.Exception(thex)
                Throw
            Catch ex As Exception
                spl.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.GetDataTable: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Returns the rows for one operator code as a table instead of a single row. When nothing
    ''' matches, the caller gets an empty table rather than the Nothing that GetDataRow returns.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal shtfldOperatorCode As Int16) As clsDtOPERATOR
        Using spl As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR] WHERE [fldOperatorCode] = @fldOperatorCode"
                Using sqlcmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    sqlcmd.CommandTimeout = 5
                    ' Sent as a smallint parameter, as in GetDataRow.
                    sqlcmd.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    Using sqldt As New SqlClient.SqlDataAdapter(sqlcmd)
                        Dim dtOPERATOR As New clsDtOPERATOR
                        sqldt.Fill(dtOPERATOR)
                        Return dtOPERATOR
                    End Using
                End Using
            Catch thex As System.Threading.ThreadAbortException
                spl.Exception(thex)
                Throw
            Catch ex As Exception
                spl.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.GetDataTable: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Filters to one operator code and sorts by the caller's text, which is placed after the fixed
    ''' WHERE clause exactly as given.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal shtfldOperatorCode As Int16) As clsDtOPERATOR
        Using spl As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR] WHERE [fldOperatorCode] = @fldOperatorCode ORDER BY " & strOrderBy
                Using sqlcmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    sqlcmd.CommandTimeout = 5
                    sqlcmd.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    Using sqldt As New SqlClient.SqlDataAdapter(sqlcmd)
                        Dim dtOPERATOR As New clsDtOPERATOR
                        sqldt.Fill(dtOPERATOR)
                        Return dtOPERATOR
                    End Using
                End Using
            Catch thex As System.Threading.ThreadAbortException
                spl.Exception(thex)
                Throw
            Catch ex As Exception
                spl.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.GetDataTable: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Returns all OPERATOR rows inside the typed data set instead of a bare table.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDsOPERATOR
        Using spl As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"
                Using sqlcmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    sqlcmd.CommandTimeout = 5
                    Using sqlda As New SqlClient.SqlDataAdapter(sqlcmd)
                        Dim dsOPERATOR As New clsDsOPERATOR
                        ' The name "OPERATOR" tells Fill which table of the data set receives the
                        ' rows. If the data set already defines a table of that name, its columns
                        ' are used; otherwise Fill creates the table.
                        sqlda.Fill(dsOPERATOR, "OPERATOR")
                        Return dsOPERATOR
                    End Using
                End Using
            Catch thex As System.Threading.ThreadAbortException
                spl.Exception(thex)
                Throw
            Catch ex As Exception
                spl.Exception(ex)
                ' The data set methods use their own message prefix, so the text shows which
                ' family of methods failed.
                Throw New ApplicationException("clsDbOPERATOR.GetDataSet: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' The data set form of the sorted query: every row, ordered by the caller's text, placed in
    ''' the "OPERATOR" table.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDsOPERATOR
        Using spl As New modPerformance.TraceObject
            Try
                ' As in GetDataTableSort, strOrderBy must be valid sort text, because it becomes
                ' the end of the statement unchanged.
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR] ORDER BY " & strOrderBy
                Using sqlcmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    sqlcmd.CommandTimeout = 5
                    Using sqlda As New SqlClient.SqlDataAdapter(sqlcmd)
                        Dim dsOPERATOR As New clsDsOPERATOR
                        sqlda.Fill(dsOPERATOR, "OPERATOR")
                        Return dsOPERATOR
                    End Using
                End Using
            Catch thex As System.Threading.ThreadAbortException
                spl.Exception(thex)
                Throw
            Catch ex As Exception
                spl.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.GetDataSet: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' The data set form of the parameter filter. It builds the same equality clauses as the
    ''' parameter overload of GetDataTable and fills the "OPERATOR" table.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsOPERATOR
        Using spl As New modPerformance.TraceObject
            Try
                Dim asInsert As New List(Of String)
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"
                For Each spmParam As SqlClient.SqlParameter In aspParams
                    ' A name without '@' stops the call before any SQL runs, and the general catch
                    ' wraps that error.
                    If Not spmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spmParam.ParameterName)
                    asInsert.Add("[" & spmParam.ParameterName.Trim("@"c) & "] = " & spmParam.ParameterName)
                Next
                ' With no parameters this adds nothing, and the whole table is loaded into the
                ' data set.
                If asInsert.Count > 0 Then strSQL &= " WHERE " & Join(asInsert.ToArray, " AND ")
                Using sqlcmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    sqlcmd.CommandTimeout = 5
                    ' The caller's parameter objects are attached directly, so they must not
                    ' already belong to another command.
                    sqlcmd.Parameters.AddRange(aspParams)
                    Using sqlda As New SqlClient.SqlDataAdapter(sqlcmd)
                        Dim dsOPERATOR As New clsDsOPERATOR
                        sqlda.Fill(dsOPERATOR, "OPERATOR")
                        Return dsOPERATOR
                    End Using
                End Using
            Catch thex As System.Threading.ThreadAbortException
                spl.Exception(thex)
                Throw
            Catch ex As Exception
                spl.Exception(ex)
                Throw New ApplicationException("clsDbOPERATOR.GetDataSet: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>
    ''' The data set form with both the equality filter and the sort. With no parameters it returns
    ''' the whole table in the caller's order.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsOPERATOR
        Using spl As New modPerformance.TraceObject
            Try
                Dim asInsert As New List(Of String)
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldOperatorName], [fldOperatorPassword], [fldOperatorMaster], [fldOperatorActive], [fldOperatorDomainUser], [fldOperatorMSAGraderCode], [fldOperatorDomainIdentifier], [OperatorPreviledge], [fldOperatorTimeoutMinutes] FROM [OPERATOR]"
                For Each spmParam As SqlClient.SqlParameter In aspParams
                    If Not spmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spmParam.ParameterName)
                    ' Each clause compares one column for equality. This method has no LIKE
                    ' branch, so a string such as "Jo%" is matched literally.
                    asInsert.Add("[" & spmParam.ParameterName.Trim("@"c) & "] = " & spmParam.ParameterName)
                Next
                If asInsert.Count > 0 Then strSQL &= " WHERE " & Join(asInsert.ToArray, " AND ")
                ' The sort text goes after the optional WHERE clause, which keeps the statement in
                ' valid order in both cases.
                strSQL &= " ORDER BY " & strOrderBy
                Using sqlcmd As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    sqlcmd.CommandTimeout = 5
                    sqlcmd.Parameters.AddRange(aspParams)
                    Using sqlda As New SqlClient.SqlDataAdapter(sqlcmd)
                        Dim dsOPERATOR As New clsDsOPERATOR
                        ' Rows go into the data set's "OPERATOR" table, the same target as the
                        ' other GetDataSet methods, so callers can read them the same way.
                        sqlda.Fill(dsOPERATOR, "OPERATOR")
                        Return dsOPERATOR
                    End Using
                End Using
            Catch thex As System.Threading.ThreadAbortException
                spl.Exception(thex)
                Throw
            Catch ex As Exception
                spl.Exception(ex)
                ' Keeps the original exception as InnerException, as every method in this class
                ' does, so the cause of a failed fill stays available to the caller.
                Throw New ApplicationException("clsDbOPERATOR.GetDataSet: Error retrieving data from table ""OPERATOR"": " & ex.Message, ex)
            End Try
        End Using
    End Function
End Class

' Reads rows of the xPrivilege table into either a typed DataTable (clsDtxPrivilege) or a typed
' DataSet (clsDsxPrivilege). Overloads cover no filter, an equality filter built from the names of
' the caller's SqlParameter objects, a LIKE filter for string values, and a lookup by one
' PrivilegeID Guid, each with an optional ORDER BY text. Every method follows the same steps:
' validate the inputs, assemble the SELECT text, open a new connection from g_strConnectionString,
' attach any parameters, fill the result through a SqlDataAdapter, then close the connection. The
' only shared state is read-only: the connection string and g_strOrderByListPattern. Each call
' runs inside a TraceObject scope that is handed any exception before it propagates.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions


Partial Public NotInheritable Class clsDbxPrivilege
    '****** FILL METHOD******'
    ''' <summary>
    ''' Provides a DataTable of records from the xPrivilege table.
    ''' </summary>
    ''' <remarks>This routine does not use parameters and is not vulnerable to SQL injection attacks.</remarks>
    Friend Shared Function GetDataTable() As clsDtxPrivilege
        ' The TraceObject is disposed when the method leaves, by return or by throw, so its scope
        ' covers the query and both catch blocks that report to it.
        Using tMon As New TraceObject
            ' ret is assigned only inside the Using blocks. The Return below is reached only after
            ' Fill has completed, because both catch blocks rethrow.
            Dim ret As clsDtxPrivilege
            Try
                ' The column list is fixed. The adapter matches columns by name, and an adapter's
                ' default MissingSchemaAction adds any returned column the typed table lacks as an
                ' extra untyped column.
                Dim strSQL As String = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"

                ' A new connection is made for every call. ADO.NET pooling makes this cheap when
                ' the same connection string is reused, unless the string turns pooling off.
                Using sqlConn As New SqlConnection(g_strConnectionString)
                    ' The connection is opened before Fill, so the adapter uses it in the state it
                    ' finds it. Had it been left closed, Fill would open and close it on its own.
                    sqlConn.Open()
                    Using sqlComm As New SqlCommand(strSQL, sqlConn)
                        ' Sixty seconds replaces the SqlCommand default of 30. A query that runs
                        ' longer raises a SqlException, which reaches the general catch below.
                        sqlComm.CommandTimeout = 60

                        Using sqlDA As New SqlDataAdapter(sqlComm)
                            ret = New clsDtxPrivilege
                            ' Fill loads every returned row into the typed table. When the table
                            ' has no rows, an empty table is returned, not Nothing.
                            sqlDA.Fill(ret)
                        End Using
                    End Using
                    ' If an exception skips this Close, disposing sqlConn at the end of the Using
                    ' still closes it.
                    sqlConn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' The abort is reported and rethrown as it is, so the general handler below does
                ' not rewrap it as an ApplicationException.
                tMon.Exception(ex)
                ' Throw with no argument keeps the original stack trace.
                Throw

            Catch ex As Exception
                tMon.Exception(ex)
                ' Connection, timeout and invalid-column errors all end here. The new message is
                ' the method name and table followed by ex.Message, and ex is kept as
                ' InnerException for callers that need the SqlException details.
                Throw New ApplicationException("clsDbxPrivilege.GetDataTable: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try
            Return ret
        End Using
    End Function

    ''' <summary>
    ''' Provides a DataTable of records from the xPrivilege table.
    ''' </summary>
    ''' <remarks>This routine does not use parameters and is not vulnerable to SQL injection attacks.</remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtxPrivilege
        Using tMon As New TraceObject
            Dim ret As clsDtxPrivilege
            Try
                ' A Nothing strOrderBy skips this check and means no sorting. Any other value,
                ' including an empty or blank string, must match g_strOrderByListPattern, or the
                ' call fails before a connection is opened. The exception thrown here is caught by
                ' the general handler below and wrapped again.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                Dim strSQL As String = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"
                ' The text is appended exactly as given, so whatever the pattern accepts reaches
                ' the server. Example: 'AccessID DESC' gives '... FROM [xPrivilege] ORDER BY
                ' AccessID DESC'. A blank string the pattern accepts has a trimmed length of 0, so
                ' nothing is added.
                If strOrderBy IsNot Nothing AndAlso strOrderBy.Trim().Length > 0 Then strSQL &= " ORDER BY " & strOrderBy

                Using sqlConn As New SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlComm As New SqlCommand(strSQL, sqlConn)
                        sqlComm.CommandTimeout = 60

                        Using sqlDA As New SqlDataAdapter(sqlComm)
                            ret = New clsDtxPrivilege
                            sqlDA.Fill(ret)
                        End Using
                    End Using
                    sqlConn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tMon.Exception(ex)
                Throw

            Catch ex As Exception
                tMon.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataTable: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try
            Return ret
        End Using
    End Function

    ''' <summary>
    ''' Provides a DataTable of records from the xPrivilege table.
    ''' </summary>
    ''' <remarks>This routine accepts parameters and uses equality methods for all fields specified. For LIKE searches, see <see cref="GetDataTableLike"/>.</remarks>
    Friend Shared Function GetDataTable(ParamArray aspParams() As SqlParameter) As clsDtxPrivilege
        Using tMon As New TraceObject
            Dim ret As clsDtxPrivilege
            Try
                ' strParams collects one condition per parameter, and the conditions are joined
                ' with AND below.
                Dim strParams As New List(Of String)
                Dim strSQL As String = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"
                ' Each parameter name is also used as a column name: '@AccessID' becomes
                ' '[AccessID] = @AccessID'. Passing Nothing explicitly as the array fails here
                ' with a NullReferenceException, which the general handler wraps.
                For Each Param In aspParams
                    ' This check gives a specific message for a missing '@'. The regex below
                    ' rejects everything else that is not allowed.
                    If Not Param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                    ' The name is pasted into the SQL text as a bracketed identifier, and only
                    ' letters, digits and underscores may follow the '@', so it cannot close the
                    ' bracket or add clauses. A name that passes but matches no column fails at
                    ' execution with an invalid column error.
                    If Not Regex.IsMatch(Param.ParameterName, "^@\w+$") Then Throw New ApplicationException("Invalid parameter name. Parameter: " & Param.ParameterName)
                    ' Trim('@'c) strips the leading '@'. The regex has already ruled out any other
                    ' '@' in the name.
                    strParams.Add("[" & Param.ParameterName.Trim("@"c) & "] = " & Param.ParameterName)
                Next
                ' With no parameters, no WHERE is added and every row is returned. Example:
                ' @AccessID and @AccessIsActive give 'WHERE [AccessID] = @AccessID AND
                ' [AccessIsActive] = @AccessIsActive'.
                If strParams.Count > 0 Then strSQL &= " WHERE " & Join(strParams.ToArray, " AND ")

                Using sqlConn As New SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlComm As New SqlCommand(strSQL, sqlConn)
                        sqlComm.CommandTimeout = 60
                        ' The caller's own SqlParameter objects are attached, so their values,
                        ' types and sizes are what the server receives. SqlClient will not add a
                        ' parameter that another collection already holds, so callers need new
                        ' parameter objects for each call.
                        sqlComm.Parameters.AddRange(aspParams)

                        Using sqlDA As New SqlDataAdapter(sqlComm)
                            ret = New clsDtxPrivilege
                            sqlDA.Fill(ret)
                        End Using
                    End Using
                    sqlConn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tMon.Exception(ex)
                Throw

            Catch ex As Exception
                tMon.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataTable: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try
            Return ret
        End Using
    End Function

    ''' <summary>
    ''' Provides a DataTable of records from the xPrivilege table.
    ''' </summary>
    ''' <remarks>This routine accepts parameters and uses equality methods for all fields specified. For LIKE searches, see <see cref="GetDataTableLike"/>.</remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtxPrivilege
        Using tMon As New TraceObject
            Dim ret As clsDtxPrivilege
            Try
                Dim strParams As New List(Of String)
                Dim strSQL As String = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"
                For Each Param In aspParams
                    If Not Param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                    If Not Regex.IsMatch(Param.ParameterName, "^@\w+$") Then Throw New ApplicationException("Invalid parameter name. Parameter: " & Param.ParameterName)
                    strParams.Add("[" & Param.ParameterName.Trim("@"c) & "] = " & Param.ParameterName)
                Next
                ' The WHERE clause is added before ORDER BY because SQL requires ORDER BY to come
                ' last.
                If strParams.Count > 0 Then strSQL &= " WHERE " & Join(strParams.ToArray, " AND ")
                ' The order text is checked only after the parameter names, so a bad parameter
                ' name is reported first. Either failure happens before the connection opens.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                ' Example: strOrderBy 'AccessDescription' with @AccessIsActive gives '... WHERE
                ' [AccessIsActive] = @AccessIsActive ORDER BY AccessDescription'.
                If strOrderBy IsNot Nothing AndAlso strOrderBy.Trim().Length > 0 Then strSQL &= " ORDER BY " & strOrderBy

                Using sqlConn As New SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlComm As New SqlCommand(strSQL, sqlConn)
                        sqlComm.CommandTimeout = 60
                        ' The command text refers to parameters only by name, so the order of the
                        ' array does not matter to SqlClient.
                        sqlComm.Parameters.AddRange(aspParams)

                        Using sqlDA As New SqlDataAdapter(sqlComm)
                            ret = New clsDtxPrivilege
                            sqlDA.Fill(ret)
                        End Using
                    End Using
                    sqlConn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tMon.Exception(ex)
                Throw

            Catch ex As Exception
                tMon.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataTable: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try
            Return ret
        End Using
    End Function

    ''' <summary>
    ''' Provides a DataTable of records from the xPrivilege table.
    ''' </summary>
    ''' <remarks>This routine accepts parameters and uses the LIKE method for string fields and the equals (=) method for all others. For exact searches for strings see <see cref="GetDataTable(SqlParameter())"/></remarks>
    Friend Shared Function GetDataTableLike(ParamArray aspParams() As SqlParameter) As clsDtxPrivilege
        Using tMon As New TraceObject
            Dim ret As clsDtxPrivilege
            Try
                Dim strParams As New List(Of String)
                Dim strSQL As String = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"
                For Each Param In aspParams
                    If Not Param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                    If Not Regex.IsMatch(Param.ParameterName, "^@\w+$") Then Throw New ApplicationException("Invalid parameter name. Parameter: " & Param.ParameterName)
                    ' The operator depends on the runtime type of Value, not on SqlDbType. A
                    ' String value gets LIKE. Anything else, including Nothing and DBNull.Value,
                    ' gets '=', so a string-typed parameter whose Value is not a String uses
                    ' equality.
                    If TypeOf (Param.Value) Is String Then
                        ' No wildcards are added, so the caller puts them in the value.
                        ' '@AccessDescription' = 'Adm%' matches descriptions that start with Adm.
                        ' 'Admin' with no % acts like an exact comparison, apart from LIKE's own
                        ' meaning for characters such as '_' and '['.
                        strParams.Add("[" & Param.ParameterName.Trim("@"c) & "] LIKE " & Param.ParameterName)
                    Else
                        strParams.Add("[" & Param.ParameterName.Trim("@"c) & "] = " & Param.ParameterName)
                    End If
                Next
                ' Example: @AccessDescription = 'Adm%' and @AccessInsert = True give 'WHERE
                ' [AccessDescription] LIKE @AccessDescription AND [AccessInsert] = @AccessInsert'.
                If strParams.Count > 0 Then strSQL &= " WHERE " & Join(strParams.ToArray, " AND ")

                Using sqlConn As New SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlComm As New SqlCommand(strSQL, sqlConn)
                        sqlComm.CommandTimeout = 60
                        ' The values reach the server only as parameters. The SQL text holds just
                        ' their names and the chosen operators.
                        sqlComm.Parameters.AddRange(aspParams)

                        Using sqlDA As New SqlDataAdapter(sqlComm)
                            ret = New clsDtxPrivilege
                            sqlDA.Fill(ret)
                        End Using
                    End Using
                    sqlConn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tMon.Exception(ex)
                Throw

            Catch ex As Exception
                tMon.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataTable: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try
            Return ret
        End Using
    End Function

    ''' <summary>
    ''' Provides a DataTable of records from the xPrivilege table.
    ''' </summary>
    ''' <remarks>This routine accepts parameters and uses the LIKE method for string fields and the equals (=) method for all others. For exact searches for strings see <see cref="GetDataTable(SqlParameter())"/></remarks>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtxPrivilege
        Using tMon As New TraceObject
            Dim ret As clsDtxPrivilege
            Try
                Dim strParams As New List(Of String)
                Dim strSQL As String = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"
                For Each Param In aspParams
                    If Not Param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                    If Not Regex.IsMatch(Param.ParameterName, "^@\w+$") Then Throw New ApplicationException("Invalid parameter name. Parameter: " & Param.ParameterName)
                    ' The operator is chosen as in GetDataTableLike. Only the ORDER BY step below
                    ' differs.
                    If TypeOf (Param.Value) Is String Then
                        strParams.Add("[" & Param.ParameterName.Trim("@"c) & "] LIKE " & Param.ParameterName)
                    Else
                        strParams.Add("[" & Param.ParameterName.Trim("@"c) & "] = " & Param.ParameterName)
                    End If
                Next
                If strParams.Count > 0 Then strSQL &= " WHERE " & Join(strParams.ToArray, " AND ")
                ' The sort text is validated after the WHERE conditions are built, so a bad
                ' parameter name is reported before a bad order clause.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                ' ORDER BY is appended after the WHERE, e.g. 'WHERE [AccessDescription] LIKE
                ' @AccessDescription ORDER BY AccessID'.
                If strOrderBy IsNot Nothing AndAlso strOrderBy.Trim().Length > 0 Then strSQL &= " ORDER BY " & strOrderBy

                Using sqlConn As New SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlComm As New SqlCommand(strSQL, sqlConn)
                        sqlComm.CommandTimeout = 60
                        sqlComm.Parameters.AddRange(aspParams)

                        Using sqlDA As New SqlDataAdapter(sqlComm)
                            ret = New clsDtxPrivilege
                            sqlDA.Fill(ret)
                        End Using
                    End Using
                    sqlConn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tMon.Exception(ex)
                Throw

            Catch ex As Exception
                tMon.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataTable: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try
            Return ret
        End Using
    End Function

    ''' <summary>
    ''' Provides a DataTable of records from the xPrivilege table.
    ''' </summary>
    ''' <remarks>This method uses the primary key for the request.</remarks>
    Friend Shared Function GetDataTable(ByVal guidPrivilegeID As Guid) As clsDtxPrivilege
        Using tMon As New TraceObject
            Dim ret As clsDtxPrivilege
            Try
                ' The key is the only filter and is passed as a parameter, so no text from the
                ' caller enters the SQL.
                Dim strSQL As String = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege] WHERE [PrivilegeID] = @PrivilegeID"

                Using sqlConn As New SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlComm As New SqlCommand(strSQL, sqlConn)
                        sqlComm.CommandTimeout = 60
                        ' AddWithValue infers a uniqueidentifier parameter from the Guid. A key
                        ' with no matching row returns an empty table, not an error.
                        sqlComm.Parameters.AddWithValue("@PrivilegeID", guidPrivilegeID)

                        Using sqlDA As New SqlDataAdapter(sqlComm)
                            ret = New clsDtxPrivilege
                            ' The table receives every row whose PrivilegeID equals the key.
                            sqlDA.Fill(ret)
                        End Using
                    End Using
                    sqlConn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tMon.Exception(ex)
                Throw

            Catch ex As Exception
                tMon.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataTable: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try
            Return ret
        End Using
    End Function

    ''' <summary>
    ''' Provides a DataTable of records from the xPrivilege table.
    ''' </summary>
    ''' <remarks>This method uses the primary key for the request.</remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal guidPrivilegeID As Guid) As clsDtxPrivilege
        Using tMon As New TraceObject
            Dim ret As clsDtxPrivilege
            Try
                ' As in the other sort overloads, the order text is validated before the SQL is
                ' built and before any connection opens.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                Dim strSQL As String = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege] WHERE [PrivilegeID] = @PrivilegeID"
                ' ORDER BY follows the fixed WHERE, so it only orders rows that share the given
                ' PrivilegeID.
                If strOrderBy IsNot Nothing AndAlso strOrderBy.Trim().Length > 0 Then strSQL &= " ORDER BY " & strOrderBy

                Using sqlConn As New SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlComm As New SqlCommand(strSQL, sqlConn)
                        sqlComm.CommandTimeout = 60
                        sqlComm.Parameters.AddWithValue("@PrivilegeID", guidPrivilegeID)

                        Using sqlDA As New SqlDataAdapter(sqlComm)
                            ret = New clsDtxPrivilege
                            sqlDA.Fill(ret)
                        End Using
                    End Using
                    sqlConn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tMon.Exception(ex)
                Throw

            Catch ex As Exception
                tMon.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataTable: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try
            Return ret
        End Using
    End Function


    '****** FILL METHOD ******'
    ''' <summary>
    ''' Provides a DataSet of records from the xPrivilege table.
    ''' </summary>
    ''' <remarks>This routine does not use parameters and is not vulnerable to SQL injection attacks.</remarks>
    Friend Shared Function GetDataSet() As clsDsxPrivilege
        Using tMon As New TraceObject
            ' clsDsxPrivilege is filled as a DataSet, and the result goes into the member table
            ' named in the Fill call below.
            Dim ret As clsDsxPrivilege
            Try
                Dim strSQL As String = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"

                Using sqlConn As New SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlComm As New SqlCommand(strSQL, sqlConn)
                        sqlComm.CommandTimeout = 60

                        Using sqlDA As New SqlDataAdapter(sqlComm)
                            ret = New clsDsxPrivilege
                            ' Passing a table name makes Fill load the result into the DataSet
                            ' table called xPrivilege. If the typed DataSet defines that table,
                            ' the rows go into it; otherwise Fill creates a table with that name.
                            sqlDA.Fill(ret, "xPrivilege")
                        End Using
                    End Using
                    sqlConn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tMon.Exception(ex)
                Throw

            Catch ex As Exception
                tMon.Exception(ex)
                ' Failures are wrapped as in the DataTable methods, with GetDataSet in the
                ' message.
                Throw New ApplicationException("clsDbxPrivilege.GetDataSet: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try
            Return ret
        End Using
    End Function

    ''' <summary>
    ''' Provides a DataSet of records from the xPrivilege table.
    ''' </summary>
    ''' <remarks>This routine does not use parameters and is not vulnerable to SQL injection attacks.</remarks>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsxPrivilege
        Using tMon As New TraceObject
            Dim ret As clsDsxPrivilege
            Try
                ' The sort text is checked before the SQL is built, with the same rule for
                ' Nothing, blank and nonmatching values as GetDataTableSort.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                Dim strSQL As String = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"
                ' Appended exactly as given after the check. A blank value adds nothing.
                If strOrderBy IsNot Nothing AndAlso strOrderBy.Trim().Length > 0 Then strSQL &= " ORDER BY " & strOrderBy

                Using sqlConn As New SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlComm As New SqlCommand(strSQL, sqlConn)
                        sqlComm.CommandTimeout = 60

                        Using sqlDA As New SqlDataAdapter(sqlComm)
                            ret = New clsDsxPrivilege
                            ' Sorted rows keep the server's order as they are loaded into the
                            ' xPrivilege table of the DataSet.
                            sqlDA.Fill(ret, "xPrivilege")
                        End Using
                    End Using
                    sqlConn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tMon.Exception(ex)
                Throw

            Catch ex As Exception
                tMon.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataSet: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try
            Return ret
        End Using
    End Function

    ''' <summary>
    ''' Provides a DataSet of records from the xPrivilege table.
    ''' </summary>
    ''' <remarks>This routine accepts parameters and uses equality methods for all fields specified. For LIKE searches, see <see cref="GetDataSetLike"/>.</remarks>
    Friend Shared Function GetDataSet(ParamArray aspParams() As SqlParameter) As clsDsxPrivilege
        Using tMon As New TraceObject
            Dim ret As clsDsxPrivilege
            Try
                Dim strParams As New List(Of String)
                Dim strSQL As String = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"
                For Each Param In aspParams
                    If Not Param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                    If Not Regex.IsMatch(Param.ParameterName, "^@\w+$") Then Throw New ApplicationException("Invalid parameter name. Parameter: " & Param.ParameterName)
                    ' Each name becomes a bracketed column in an equality condition, as in the
                    ' DataTable overload.
                    strParams.Add("[" & Param.ParameterName.Trim("@"c) & "] = " & Param.ParameterName)
                Next
                ' No parameters means no WHERE, and the whole table is loaded.
                If strParams.Count > 0 Then strSQL &= " WHERE " & Join(strParams.ToArray, " AND ")

                Using sqlConn As New SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlComm As New SqlCommand(strSQL, sqlConn)
                        sqlComm.CommandTimeout = 60
                        ' The caller's SqlParameter objects are attached to this command, so they
                        ' need to be new, not already held by another command.
                        sqlComm.Parameters.AddRange(aspParams)

                        Using sqlDA As New SqlDataAdapter(sqlComm)
                            ret = New clsDsxPrivilege
                            sqlDA.Fill(ret, "xPrivilege")
                        End Using
                    End Using
                    sqlConn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tMon.Exception(ex)
                Throw

            Catch ex As Exception
                tMon.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataSet: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try
            Return ret
        End Using
    End Function

    ''' <summary>
    ''' Provides a DataSet of records from the xPrivilege table.
    ''' </summary>
    ''' <remarks>This routine accepts parameters and uses equality methods for all fields specified. For LIKE searches, see <see cref="GetDataSetLike"/>.</remarks>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsxPrivilege
        Using tMon As New TraceObject
            Dim ret As clsDsxPrivilege
            Try
                Dim strParams As New List(Of String)
                Dim strSQL As String = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"
                For Each Param In aspParams
                    If Not Param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                    If Not Regex.IsMatch(Param.ParameterName, "^@\w+$") Then Throw New ApplicationException("Invalid parameter name. Parameter: " & Param.ParameterName)
                    strParams.Add("[" & Param.ParameterName.Trim("@"c) & "] = " & Param.ParameterName)
                Next
                If strParams.Count > 0 Then strSQL &= " WHERE " & Join(strParams.ToArray, " AND ")
                ' Checked only after the parameter loop, so parameter name errors come first.
                If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
                ' Added after WHERE so the clause order stays valid SQL.
                If strOrderBy IsNot Nothing AndAlso strOrderBy.Trim().Length > 0 Then strSQL &= " ORDER BY " & strOrderBy

                Using sqlConn As New SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlComm As New SqlCommand(strSQL, sqlConn)
                        sqlComm.CommandTimeout = 60
                        sqlComm.Parameters.AddRange(aspParams)

                        Using sqlDA As New SqlDataAdapter(sqlComm)
                            ret = New clsDsxPrivilege
                            sqlDA.Fill(ret, "xPrivilege")
                        End Using
                    End Using
                    sqlConn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tMon.Exception(ex)
                Throw

            Catch ex As Exception
                tMon.Exception(ex)
                Throw New ApplicationException("clsDbxPrivilege.GetDataSet: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try
            Return ret
        End Using
    End Function

    ''' <summary>
    ''' Provides a DataSet of records from the xPrivilege table.
    ''' </summary>
    ''' <remarks>This routine accepts parameters and uses the LIKE method for string fields and the equals (=) method for all others. For exact searches for strings see <see cref="GetDataSet(SqlParameter())"/>.</remarks>
    Friend Shared Function GetDataSetLike(ParamArray aspParams() As SqlParameter) As clsDsxPrivilege
        Using tMon As New TraceObject
            Dim ret As clsDsxPrivilege
            Try
                Dim strParams As New List(Of String)
                Dim strSQL As String = "SELECT [PrivilegeID], [AccessID], [AccessDescription], [AccessInsert], [AccessUpdate], [AccessDelete], [AccessView], [AccessIsActive] FROM [xPrivilege]"
                For Each Param In aspParams
                    If Not Param.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & Param.ParameterName)
                    If Not Regex.IsMatch(Param.ParameterName, "^@\w+$") Then Throw New ApplicationException("Invalid parameter name. Parameter: " & Param.ParameterName)
                    ' Only a runtime String value gets LIKE. Nothing, DBNull.Value and every other
                    ' type fall to '='.
                    If TypeOf (Param.Value) Is String Then
                        ' The value must carry its own % or _ wildcards. The code adds none.
                        strParams.Add("[" & Param.ParameterName.Trim("@"c) & "] LIKE " & Param.ParameterName)
                    Else
                        strParams.Add("[" & Param.ParameterName.Trim("@"c) & "] = " & Param.ParameterName)
                    End If
                Next
                ' Example: @AccessDescription = '%Edit%' gives 'WHERE [AccessDescription] LIKE
                ' @AccessDescription'. No parameters means every row is loaded.
                If strParams.Count > 0 Then strSQL &= " WHERE " & Join(strParams.ToArray, " AND ")

                Using sqlConn As New SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlComm As New SqlCommand(strSQL, sqlConn)
                        sqlComm.CommandTimeout = 60
                        sqlComm.Parameters.AddRange(aspParams)

                        Using sqlDA As New SqlDataAdapter(sqlComm)
                            ret = New clsDsxPrivilege
                            ' Rows go into the DataSet's xPrivilege table by name, as in
                            ' GetDataSet.
                            sqlDA.Fill(ret, "xPrivilege")
                        End Using
                    End Using
                    sqlConn.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                tMon.Exception(ex)
                Throw

            Catch ex As Exception
                tMon.Exception(ex)
                ' Every non-abort failure, including the validation exceptions thrown above, is
                ' wrapped here with GetDataSet in the message.
                Throw New ApplicationException("clsDbxPrivilege.GetDataSet: Error retrieving data from table ""xPrivilege"": " & ex.Message, ex)
            End Try
            Return ret
        End Using
    End Function

End Class

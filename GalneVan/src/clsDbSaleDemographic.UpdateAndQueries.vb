Partial Public NotInheritable Class clsDbSaleDemographic

    ''' <summary>
    ''' Overwrites every non-key column from the row, matched on SaleDemographicID, on a connection
    ''' opened and closed here. If no row has that ID, nothing changes and no error is raised,
    ''' because the affected-row count is ignored.
    ''' </summary>
    Friend Shared Sub Update(ByVal drRow As clsDrSaleDemographic)
        ' clsPerf wraps the whole body, so both Catch blocks below can pass the exception to it
        ' while it is still alive, before it is disposed at End Using.
        Using clsPerf As New TraceObject
            Try
                ' SaleDemographicID appears only in the WHERE clause, so this method can never
                ' change a row's key. It only locates the row by the key and rewrites the other
                ' four columns.
                Dim strChangeSql As String = "UPDATE [SaleDemographic] SET [SaleID] = @SaleID, [IsGroup] = @IsGroup, [Gender] = @Gender, [Age] = @Age WHERE [SaleDemographicID] = @SaleDemographicID"
                Using cn As New SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlClient.SqlCommand(strChangeSql, cn)
                        ' Sixty seconds, twice the ADO.NET default of 30, is used for every
                        ' command in this class.
                        cmd.CommandTimeout = 60
                        With cmd
                            ' The row's values are passed as they stand, so a DBNull in the row
                            ' writes NULL to that column.
                            .Parameters.Add("@SaleDemographicID", SqlDbType.Int).Value = drRow(FieldNameSaleDemographicID)
                            ' drRow's SaleID must convert to a 64-bit integer, because the
                            ' parameter is BigInt. If it cannot, SqlClient throws when the command
                            ' runs, and the Catch below wraps that error.
                            .Parameters.Add("@SaleID", SqlDbType.BigInt).Value = drRow(FieldNameSaleID)
                            .Parameters.Add("@IsGroup", SqlDbType.Bit).Value = drRow(FieldNameIsGroup)
                            ' No Size is given for the NVarChar parameters, so SqlClient takes the
                            ' size from the length of each value. A longer Gender or Age string is
                            ' sent in full, and the column's own length decides whether the server
                            ' accepts it.
                            .Parameters.Add("@Gender", SqlDbType.NVarChar).Value = drRow(FieldNameGender)
                            .Parameters.Add("@Age", SqlDbType.NVarChar).Value = drRow(FieldNameAge)
                            .ExecuteNonQuery()
                        End With
                    End Using
                    ' Only reached on success. On an exception, the Using block still closes the
                    ' connection when it disposes it.
                    cn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                ' Caught separately so a thread abort is logged and rethrown unchanged, instead of
                ' being wrapped by the handler below.
                clsPerf.Exception(exThread)
                ' A bare Throw keeps the original stack trace. Throw exThread would reset it.
                Throw
            Catch ex As Exception
                clsPerf.Exception(ex)
                ' Every other failure comes out as an ApplicationException, including the one
                ' raised for a bad parameter name. The original exception, such as a SqlException,
                ' is kept as the InnerException.
                Throw New ApplicationException("clsDbSaleDemographic.Update: Error updating record in table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub Update(ByVal intSaleDemographicID As Integer, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        Using clsPerf As New TraceObject
            Try
                Dim aslColumns As New List(Of String)
                For Each spCurrent As SqlClient.SqlParameter In aspParams
                    ' Checked before any connection is opened, so a misnamed parameter fails
                    ' without touching the database.
                    If Not spCurrent.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    ' The column name comes from the parameter name, not from any list of known
                    ' columns. A misspelled name passes the '@' check above and fails only on the
                    ' server, with an invalid column error.
                    aslColumns.Add("[" & spCurrent.ParameterName.TrimStart("@"c) & "] = " & spCurrent.ParameterName)
                Next
                Dim strChangeSql As String = "UPDATE [SaleDemographic] SET " & String.Join(", ", aslColumns.ToArray) & " WHERE [SaleDemographicID] = @SaleDemographicID"
                Using cn As New SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlClient.SqlCommand(strChangeSql, cn)
                        cmd.CommandTimeout = 60
                        With cmd
                            ' The key parameter is added before the caller's parameters. If a
                            ' caller parameter is also named @SaleDemographicID, the batch
                            ' declares that variable twice and the server rejects it. So the key
                            ' can't be changed through this overload either.
                            .Parameters.Add("@SaleDemographicID", SqlDbType.Int).Value = intSaleDemographicID
                            ' The caller's own SqlParameter objects go into this command's
                            ' collection. ADO.NET refuses to add one parameter to a second
                            ' collection, so build new parameters for each call.
                            .Parameters.AddRange(aspParams)
                            ' Nothing here checks how many rows changed. An unknown ID updates
                            ' nothing and raises no error, as in the row overload above.
                            .ExecuteNonQuery()
                        End With
                    End Using
                    cn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                clsPerf.Exception(exThread)
                Throw
            Catch ex As Exception
                clsPerf.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.Update: Error updating record in table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs on the caller's connection, which must already be open and is left open. No transaction
    ''' is given, so ADO.NET rejects the command if that connection has an uncommitted local
    ''' transaction. Use the overloads that take a SqlTransaction in that case.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal intSaleDemographicID As Integer, ByVal lngSaleID As Long, ByVal blnIsGroup As Boolean, ByVal strGender As String, ByVal strAge As String)
        Using clsPerf As New TraceObject
            Try
                Dim strChangeSql As String = "UPDATE [SaleDemographic] SET [SaleID] = @SaleID, [IsGroup] = @IsGroup, [Gender] = @Gender, [Age] = @Age WHERE [SaleDemographicID] = @SaleDemographicID"
                ' The command uses the caller's connection and neither opens nor closes it. If the
                ' connection is closed, ExecuteNonQuery throws InvalidOperationException, which
                ' the Catch below wraps.
                Using cmd As New SqlClient.SqlCommand(strChangeSql, scConnection)
                    cmd.CommandTimeout = 60
                    With cmd
                        .Parameters.Add("@SaleDemographicID", SqlDbType.Int).Value = intSaleDemographicID
                        .Parameters.Add("@SaleID", SqlDbType.BigInt).Value = lngSaleID
                        .Parameters.Add("@IsGroup", SqlDbType.Bit).Value = blnIsGroup
                        .Parameters.Add("@Gender", SqlDbType.NVarChar).Value = strGender
                        .Parameters.Add("@Age", SqlDbType.NVarChar).Value = strAge
                        .ExecuteNonQuery()
                    End With
                End Using
            Catch exThread As Threading.ThreadAbortException
                clsPerf.Exception(exThread)
                Throw
            Catch ex As Exception
                clsPerf.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.Update: Error updating record in table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Combines the row-based parameters of the first Update with the caller-owned connection rules
    ''' of the previous overload. DBNull values in the row write NULL, and the caller's connection
    ''' must already be open with no pending local transaction.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal drRow As clsDrSaleDemographic)
        Using clsPerf As New TraceObject
            Try
                Dim strChangeSql As String = "UPDATE [SaleDemographic] SET [SaleID] = @SaleID, [IsGroup] = @IsGroup, [Gender] = @Gender, [Age] = @Age WHERE [SaleDemographicID] = @SaleDemographicID"
                Using cmd As New SqlClient.SqlCommand(strChangeSql, scConnection)
                    cmd.CommandTimeout = 60
                    With cmd
                        .Parameters.Add("@SaleDemographicID", SqlDbType.Int).Value = drRow(FieldNameSaleDemographicID)
                        .Parameters.Add("@SaleID", SqlDbType.BigInt).Value = drRow(FieldNameSaleID)
                        .Parameters.Add("@IsGroup", SqlDbType.Bit).Value = drRow(FieldNameIsGroup)
                        .Parameters.Add("@Gender", SqlDbType.NVarChar).Value = drRow(FieldNameGender)
                        .Parameters.Add("@Age", SqlDbType.NVarChar).Value = drRow(FieldNameAge)
                        .ExecuteNonQuery()
                    End With
                End Using
            Catch exThread As Threading.ThreadAbortException
                clsPerf.Exception(exThread)
                Throw
            Catch ex As Exception
                clsPerf.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.Update: Error updating record in table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Builds the same dynamic SET list as the ParamArray overload above and runs it on the
    ''' caller's open connection, leaving that connection open afterwards. The rules for parameter
    ''' names, an empty array, and reusing parameter objects all apply unchanged.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal intSaleDemographicID As Integer, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        Using clsPerf As New TraceObject
            Try
                Dim aslColumns As New List(Of String)
                For Each spCurrent As SqlClient.SqlParameter In aspParams
                    ' The '@' check runs before any statement reaches the caller's connection. A
                    ' badly named parameter therefore leaves the connection untouched and usable.
                    If Not spCurrent.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    aslColumns.Add("[" & spCurrent.ParameterName.TrimStart("@"c) & "] = " & spCurrent.ParameterName)
                Next
                Dim strChangeSql As String = "UPDATE [SaleDemographic] SET " & String.Join(", ", aslColumns.ToArray) & " WHERE [SaleDemographicID] = @SaleDemographicID"
                Using cmd As New SqlClient.SqlCommand(strChangeSql, scConnection)
                    cmd.CommandTimeout = 60
                    With cmd
                        .Parameters.Add("@SaleDemographicID", SqlDbType.Int).Value = intSaleDemographicID
                        .Parameters.AddRange(aspParams)
                        .ExecuteNonQuery()
                    End With
                End Using
            Catch exThread As Threading.ThreadAbortException
                clsPerf.Exception(exThread)
                Throw
            Catch ex As Exception
                clsPerf.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.Update: Error updating record in table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs inside the caller's transaction. Commit or rollback stays with the caller, and a
    ''' failure here is rethrown without rolling anything back.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal intSaleDemographicID As Integer, ByVal lngSaleID As Long, ByVal blnIsGroup As Boolean, ByVal strGender As String, ByVal strAge As String)
        Using clsPerf As New TraceObject
            Try
                Dim strChangeSql As String = "UPDATE [SaleDemographic] SET [SaleID] = @SaleID, [IsGroup] = @IsGroup, [Gender] = @Gender, [Age] = @Age WHERE [SaleDemographicID] = @SaleDemographicID"
                ' The transaction must belong to scConnection. SqlClient refuses to run a command
                ' whose transaction comes from another connection, and that error is wrapped like
                ' any other.
                Using cmd As New SqlClient.SqlCommand(strChangeSql, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    With cmd
                        .Parameters.Add("@SaleDemographicID", SqlDbType.Int).Value = intSaleDemographicID
                        .Parameters.Add("@SaleID", SqlDbType.BigInt).Value = lngSaleID
                        .Parameters.Add("@IsGroup", SqlDbType.Bit).Value = blnIsGroup
                        .Parameters.Add("@Gender", SqlDbType.NVarChar).Value = strGender
                        .Parameters.Add("@Age", SqlDbType.NVarChar).Value = strAge
                        ' Any change made here becomes permanent only when the caller commits
                        ' stTransaction. A rollback by the caller undoes it.
                        .ExecuteNonQuery()
                    End With
                End Using
            Catch exThread As Threading.ThreadAbortException
                clsPerf.Exception(exThread)
                Throw
            Catch ex As Exception
                clsPerf.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.Update: Error updating record in table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Row-based update inside the caller's transaction. DBNull values in the row become NULL, and
    ''' the ID is read from the row's SaleDemographicID column. As with every overload, a missing ID
    ''' changes nothing and is not reported.
    ''' </summary>
    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal drRow As clsDrSaleDemographic)
        Using clsPerf As New TraceObject
            Try
                Dim strChangeSql As String = "UPDATE [SaleDemographic] SET [SaleID] = @SaleID, [IsGroup] = @IsGroup, [Gender] = @Gender, [Age] = @Age WHERE [SaleDemographicID] = @SaleDemographicID"
                Using cmd As New SqlClient.SqlCommand(strChangeSql, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    With cmd
                        .Parameters.Add("@SaleDemographicID", SqlDbType.Int).Value = drRow(FieldNameSaleDemographicID)
                        .Parameters.Add("@SaleID", SqlDbType.BigInt).Value = drRow(FieldNameSaleID)
                        .Parameters.Add("@IsGroup", SqlDbType.Bit).Value = drRow(FieldNameIsGroup)
                        .Parameters.Add("@Gender", SqlDbType.NVarChar).Value = drRow(FieldNameGender)
                        .Parameters.Add("@Age", SqlDbType.NVarChar).Value = drRow(FieldNameAge)
                        .ExecuteNonQuery()
                    End With
                End Using
            Catch exThread As Threading.ThreadAbortException
                clsPerf.Exception(exThread)
                Throw
            Catch ex As Exception
                clsPerf.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.Update: Error updating record in table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub Update(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal intSaleDemographicID As Integer, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        Using clsPerf As New TraceObject
            Try
                Dim aslColumns As New List(Of String)
                For Each spCurrent As SqlClient.SqlParameter In aspParams
                    ' If the name check throws here, nothing has been sent to the server, so the
                    ' caller's transaction holds no partial change from this call.
                    If Not spCurrent.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    aslColumns.Add("[" & spCurrent.ParameterName.TrimStart("@"c) & "] = " & spCurrent.ParameterName)
                Next
                Dim strChangeSql As String = "UPDATE [SaleDemographic] SET " & String.Join(", ", aslColumns.ToArray) & " WHERE [SaleDemographicID] = @SaleDemographicID"
                Using cmd As New SqlClient.SqlCommand(strChangeSql, scConnection, stTransaction)
                    cmd.CommandTimeout = 60
                    With cmd
                        .Parameters.Add("@SaleDemographicID", SqlDbType.Int).Value = intSaleDemographicID
                        .Parameters.AddRange(aspParams)
                        .ExecuteNonQuery()
                    End With
                End Using
            Catch exThread As Threading.ThreadAbortException
                clsPerf.Exception(exThread)
                Throw
            Catch ex As Exception
                clsPerf.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.Update: Error updating record in table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' With no filter and no ORDER BY, this loads the whole table and returns whichever row the
    ''' server sends first. Returns Nothing when the table is empty.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrSaleDemographic
        Using clsPerf As New TraceObject
            Dim drReturn As clsDrSaleDemographic = Nothing
            Try
                Dim strSelectSql As String = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"
                Using cn As New SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlClient.SqlCommand(strSelectSql, cn)
                        cmd.CommandTimeout = 60
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            Using dt As New clsDtSaleDemographic
                                ' Fill brings every row of the table over the network, even though
                                ' at most one row is used. On a large table this costs as much as
                                ' GetDataTable.
                                da.Fill(dt)
                                If dt.Rows.Count > 0 Then
                                    ' The cast relies on clsDtSaleDemographic creating
                                    ' clsDrSaleDemographic rows. If it did not, the
                                    ' InvalidCastException would be wrapped by the Catch below.
                                    drReturn = CType(dt.Rows(0), clsDrSaleDemographic)
                                End If
                            End Using
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                clsPerf.Exception(exThread)
                Throw
            Catch ex As Exception
                clsPerf.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataRow: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
            ' Reached only when no exception was thrown. drReturn stays Nothing when Fill returned
            ' no rows.
            Return drReturn
        End Using
    End Function

    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrSaleDemographic
        Using clsPerf As New TraceObject
            Dim drReturn As clsDrSaleDemographic = Nothing
            Try
                Dim aslWhere As New List(Of String)
                Dim strSelectSql As String = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"
                For Each spCurrent As SqlClient.SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    ' A parameter whose Value is DBNull never matches. The clause becomes "=
                    ' NULL", which is not true for any row under the default ANSI_NULLS setting.
                    aslWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                Next
                ' Join here is the VB function; it gives the same result as String.Join, with the
                ' separator passed second.
                If aslWhere.Count > 0 Then strSelectSql = strSelectSql & " WHERE " & Join(aslWhere.ToArray, " AND ")
                Using cn As New SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlClient.SqlCommand(strSelectSql, cn)
                        cmd.CommandTimeout = 60
                        ' The caller's parameter objects join this command's collection, so each
                        ' call needs new ones. Reusing one from an earlier call makes AddRange
                        ' throw, and that error is wrapped below.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            Using dt As New clsDtSaleDemographic
                                da.Fill(dt)
                                If dt.Rows.Count > 0 Then
                                    ' Only the first match is returned when several rows qualify.
                                    ' With no ORDER BY, which row that is is not fixed.
                                    drReturn = CType(dt.Rows(0), clsDrSaleDemographic)
                                End If
                            End Using
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                clsPerf.Exception(exThread)
                Throw
            Catch ex As Exception
                clsPerf.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataRow: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
            Return drReturn
        End Using
    End Function

    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDrSaleDemographic
        Using clsPerf As New TraceObject
            Dim drReturn As clsDrSaleDemographic = Nothing
            Try
                Dim aslWhere As New List(Of String)
                Dim strSelectSql As String = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"
                For Each spCurrent As SqlClient.SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    ' The choice depends on the runtime type of Value, not on the parameter's
                    ' SqlDbType. A DBNull or numeric value takes the equality branch even if the
                    ' parameter is declared NVarChar.
                    If TypeOf spCurrent.Value Is String Then
                        aslWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] LIKE " & spCurrent.ParameterName)
                    Else
                        ' Same equality clause as the filtered GetDataRow, so the DBNull rule
                        ' given there applies here too.
                        aslWhere.Add("[" & spCurrent.ParameterName.Trim("@"c) & "] = " & spCurrent.ParameterName)
                    End If
                Next
                If aslWhere.Count > 0 Then strSelectSql = strSelectSql & " WHERE " & Join(aslWhere.ToArray, " AND ")
                Using cn As New SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlClient.SqlCommand(strSelectSql, cn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            Using dt As New clsDtSaleDemographic
                                da.Fill(dt)
                                If dt.Rows.Count > 0 Then
                                    ' Only the first matching row is returned. A broad LIKE
                                    ' pattern can match many rows, and which one comes first is
                                    ' not fixed without an ORDER BY.
                                    drReturn = CType(dt.Rows(0), clsDrSaleDemographic)
                                End If
                            End Using
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                clsPerf.Exception(exThread)
                Throw
            Catch ex As Exception
                clsPerf.Exception(ex)
                ' The message names GetDataRow, so in logs a failure here looks the same as one
                ' from the GetDataRow overloads.
                Throw New ApplicationException("clsDbSaleDemographic.GetDataRow: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
            Return drReturn
        End Using
    End Function

    ''' <summary>
    ''' Returns Nothing when no row has this ID.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal intSaleDemographicID As Integer) As clsDrSaleDemographic
        Using clsPerf As New TraceObject
            Dim drReturn As clsDrSaleDemographic = Nothing
            Try
                ' The key is the only filter, so at most one row is expected, and Rows(0) is that
                ' row when it exists.
                Dim strSelectSql As String = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic] WHERE [SaleDemographicID] = @SaleDemographicID"
                Using cn As New SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlClient.SqlCommand(strSelectSql, cn)
                        cmd.CommandTimeout = 60
                        ' AddWithValue infers Int from the Integer argument, which matches the
                        ' type the updates use for this column.
                        cmd.Parameters.AddWithValue("@SaleDemographicID", intSaleDemographicID)
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            Using dt As New clsDtSaleDemographic
                                ' Fill creates the table's columns and adds the matching row. When
                                ' nothing matches, the table is left empty and drReturn stays
                                ' Nothing.
                                da.Fill(dt)
                                If dt.Rows.Count > 0 Then
                                    drReturn = CType(dt.Rows(0), clsDrSaleDemographic)
                                End If
                            End Using
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                clsPerf.Exception(exThread)
                Throw
            Catch ex As Exception
                clsPerf.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataRow: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
            Return drReturn
        End Using
    End Function

    ''' <summary>
    ''' Loads every row with no ORDER BY, so row order is whatever the server returns.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtSaleDemographic
        Using clsPerf As New TraceObject
            Try
                Dim strSelectSql As String = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"
                Using cn As New SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlClient.SqlCommand(strSelectSql, cn)
                        cmd.CommandTimeout = 60
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            ' Assigning to the function name sets the return value. An empty table
                            ' gives an empty clsDtSaleDemographic, not Nothing. If Fill throws,
                            ' the Catch rethrows, so the caller never receives a partly filled
                            ' table.
                            GetDataTable = New clsDtSaleDemographic
                            ' Fill opens nothing itself, because cn is already open.
                            ' SqlDataAdapter leaves an already-open connection open, so the Close
                            ' below still applies.
                            da.Fill(GetDataTable)
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                clsPerf.Exception(exThread)
                Throw
            Catch ex As Exception
                clsPerf.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataTable: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads the whole table sorted by the given columns. The sort text cannot be sent as a
    ''' parameter, so it is checked before any SQL is built.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtSaleDemographic
        Using clsPerf As New TraceObject
            Try
                ' Each comma-separated part must name one column of this table, optionally in
                ' brackets and optionally followed by ASC or DESC, with case ignored. "Gender,
                ' [Age] DESC" passes, but "Age DESC, 1" fails. An empty string also fails, because
                ' it splits into one empty part. A Nothing argument fails at Split and is wrapped
                ' like any other error.
                For Each strSortPart As String In strOrderBy.Split(","c)
                    ' Each part is checked on its own before any SQL is built. Inside a part, only
                    ' one optional ASC or DESC is allowed, so "Age ASC DESC" fails. Spaces around
                    ' a part are allowed by the leading and trailing \s*, so " Age " passes.
                    If Not System.Text.RegularExpressions.Regex.IsMatch(strSortPart, "^\s*\[?(SaleDemographicID|SaleID|IsGroup|Gender|Age)\]?(\s+(ASC|DESC))?\s*$", System.Text.RegularExpressions.RegexOptions.IgnoreCase) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                Next
                ' strOrderBy goes into the SQL exactly as typed, so the pattern check above is the
                ' only thing limiting it to the listed columns. A new column on the table must be
                ' added to that pattern before it can be sorted on.
                Dim strSelectSql As String = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic] ORDER BY " & strOrderBy
                Using cn As New SqlClient.SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlClient.SqlCommand(strSelectSql, cn)
                        cmd.CommandTimeout = 60
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            ' As in GetDataTable, the return value is the filled table. When the
                            ' table has no rows, the result is empty rather than Nothing.
                            GetDataTableSort = New clsDtSaleDemographic
                            da.Fill(GetDataTableSort)
                        End Using
                    End Using
                    ' The connection is closed only after Fill has read every row, so the sorted
                    ' table is complete before it is returned.
                    cn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                clsPerf.Exception(exThread)
                Throw
            Catch ex As Exception
                clsPerf.Exception(ex)
                ' The message names GetDataTable rather than GetDataTableSort. A failed sort check
                ' also ends up here, so it surfaces as an ApplicationException whose inner
                ' exception holds the "Invalid sort expression" text.
                Throw New ApplicationException("clsDbSaleDemographic.GetDataTable: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Function

End Class

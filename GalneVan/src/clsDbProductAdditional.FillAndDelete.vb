' Loads and deletes rows of the SQL Server table ProductAdditional through ADO.NET, and finds a
' row in a typed table that is already loaded. The Fill family runs one fixed column list on the
' caller's connection and transaction and adds the results to a DataSet table named
' "ProductAdditional". Its variants add a WHERE clause built from parameter names, LIKE matching
' for string values, or an ORDER BY that ValidatedProductAdditionalOrderBy checks first. The
' Delete family either opens its own connection from g_strConnectionString or runs on the caller's
' connection, with or without a transaction. Each Fill and Delete method reports a failure to a
' TraceObject and rethrows it as an ApplicationException, except a thread abort, which passes
' through unchanged.
Partial Public NotInheritable Class clsDbProductAdditional

#Region "Fill Methods"

    '''<summary>
    '''Fill(DataSet, SqlConnection, SqlTransaction)
    '''</summary>
    ''' <param name="dsDataSet">A typed or non-typed DataSet</param>
    ''' <param name="scConnection">The SqlConnection object used to retrieve the database records</param>
    ''' <param name="stTransaction">The SqlTransaction object used to also retrieve the database records</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
        ' The TraceObject lives for the whole call, so it is disposed on both a normal return and
        ' an exception; only the catches below hand it the exception itself.
        Using tTrace = New modPerformance.TraceObject()
            Try
                Dim strSql As String
                ' This column order matches s_astrProductAdditionalSortColumns. There is no WHERE,
                ' so every row of the table is read.
                strSql = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"

                ' stTransaction must belong to scConnection. If that connection has a pending
                ' local transaction, SqlClient refuses a command that does not carry it, so
                ' Nothing is valid only when no transaction is open.
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    ' CommandTimeout is in seconds. A query that runs longer than a minute is
                    ' cancelled with a SqlException, which the general catch wraps.
                    scCommand.CommandTimeout = 60
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Fill opens scConnection itself if it is closed and closes it again
                        ' afterwards; an open connection is left open. Rows go into the table
                        ' named "ProductAdditional", which is created if the DataSet lacks it.
                        ' When that table has a primary key, rows with a matching key are
                        ' refreshed; without one, repeated calls append duplicates.
                        sdaDataAdapter.Fill(dsDataSet, "ProductAdditional")
                    End Using
                End Using
            Catch eThreadAbort As Threading.ThreadAbortException
                tTrace.Exception(eThreadAbort)
                ' A bare Throw keeps the abort's own type and stack instead of burying it inside
                ' an ApplicationException, so code further up still sees a ThreadAbortException.
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                ' Any other failure, including SQL errors and timeouts, becomes an
                ' ApplicationException whose message names the table. Its InnerException keeps the
                ' original, so callers that need SqlException details can still reach them.
                Throw New ApplicationException("clsDbProductAdditional.Fill: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    '''<summary>
    '''FillSort(DataSet, String, SqlConnection, SqlTransaction)
    '''</summary>
    ''' <param name="dsDataSet">A typed or non-typed DataSet</param>
    ''' <param name="strOrderBy">The order fields and directions to sort by</param>
    ''' <param name="scConnection">The SqlConnection object used to retrieve the database records</param>
    ''' <param name="stTransaction">The SqlTransaction object used to also retrieve the database records</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
        Using tTrace = New modPerformance.TraceObject()
            Try
                Dim strSql As String
                ' The caller's sort text is checked first and then appended verbatim. "ProductCode
                ' DESC, FreightCost" yields "... FROM [ProductAdditional] ORDER BY ProductCode
                ' DESC, FreightCost". A rejected sort throws inside the Try, before any command
                ' exists, and arrives wrapped by the catch below.
                strSql = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional] ORDER BY " & ValidatedProductAdditionalOrderBy(strOrderBy)

                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "ProductAdditional")
                    End Using
                End Using
            Catch eThreadAbort As Threading.ThreadAbortException
                tTrace.Exception(eThreadAbort)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.Fill: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Fill(DataSet, SqlConnection, SqlTransaction, params SqlParameter())
    ''' </summary>
    ''' <param name="dsDataSet">A typed or non-typed DataSet</param>
    ''' <param name="scConnection">The SqlConnection object used to retrieve records from the database, based on the Where clause</param>
    ''' <param name="stTransaction">The SqlTransaction object used to also retrieve records from the database</param>
    ''' <param name="aspParams">An array of SqlParameter input parameters that specify optional WHERE conditions</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ParamArray aspParams As SqlClient.SqlParameter())
        Using tTrace = New modPerformance.TraceObject()
            Try
                Dim strSql As String
                Dim spParam As SqlClient.SqlParameter
                ' Holds one "column = parameter" condition per parameter. It stays empty when the
                ' ParamArray is called with no arguments.
                Dim alWhereParams As New List(Of String)

                strSql = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"
                For Each spParam In aspParams
                    ' Parameter names are mapped straight to columns, so each parameter must be
                    ' named after its column with a leading '@', as in "@ProductCode" for
                    ' [ProductCode]. A name without the '@' throws before any SQL runs.
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    ' Trim removes an '@' at either end, so "@VehicleID" gives "[VehicleID] =
                    ' @VehicleID". The column name is taken from the parameter name without
                    ' checking it against the table, so a misspelt name fails on the server as an
                    ' invalid column.
                    alWhereParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If alWhereParams.Count > 0 Then
                    ' Conditions are combined with AND only: @ProductCode and @VehicleID give "
                    ' WHERE [ProductCode] = @ProductCode AND [VehicleID] = @VehicleID". With no
                    ' parameters the clause is left out and every row is returned.
                    strSql &= " WHERE " & Join(alWhereParams.ToArray(), " AND ")
                End If
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The same parameter objects supply the values for the placeholders built
                    ' above, so the names in the SQL and in the collection agree. Passing a
                    ' parameter object that already sits in another command's collection raises an
                    ' ArgumentException here.
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "ProductAdditional")
                    End Using
                End Using
            Catch eThreadAbort As Threading.ThreadAbortException
                tTrace.Exception(eThreadAbort)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.Fill: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' FillSort(DataSet, String, SqlConnection, SqlTransaction, params SqlParameter())
    ''' </summary>
    ''' <param name="dsDataSet">A typed or non-typed DataSet</param>
    ''' <param name="strOrderBy">The order fields and directions to sort by</param>
    ''' <param name="scConnection">The SqlConnection object used to retrieve records from the database, based on the Where clause</param>
    ''' <param name="stTransaction">The SqlTransaction object used to also retrieve records from the database</param>
    ''' <param name="aspParams">An array of SqlParameter input parameters that specify optional WHERE conditions</param>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ParamArray aspParams As SqlClient.SqlParameter())
        Using tTrace = New modPerformance.TraceObject()
            Try
                Dim strSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim alWhereParams As New List(Of String)

                strSql = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"
                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    alWhereParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If alWhereParams.Count > 0 Then
                    strSql &= " WHERE " & Join(alWhereParams.ToArray(), " AND ")
                End If
                ' ORDER BY comes after the optional WHERE, as SQL requires. The parameter names
                ' are checked before the sort text, so a bad name is reported even when the sort
                ' is also invalid.
                strSql &= " ORDER BY " & ValidatedProductAdditionalOrderBy(strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "ProductAdditional")
                    End Using
                End Using
            Catch eThreadAbort As Threading.ThreadAbortException
                tTrace.Exception(eThreadAbort)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.Fill: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' FillLike(DataSet, SqlConnection, SqlTransaction, params SqlParameter())
    ''' </summary>
    ''' <param name="dsDataSet">A typed or non-typed DataSet</param>
    ''' <param name="scConnection">The SqlConnection object used to retrieve records from the database, based on the Where clause</param>
    ''' <param name="stTransaction">The SqlTransaction object used to also retrieve records from the database</param>
    ''' <param name="aspParams">An array of SqlParameter input parameters that specify optional WHERE conditions</param>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ParamArray aspParams As SqlClient.SqlParameter())
        Using tTrace = New modPerformance.TraceObject()
            Try
                Dim strSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim alWhereParams As New List(Of String)

                strSql = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"
                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    ' String values are matched with LIKE and all other values with =. No
                    ' wildcards are added, so the caller writes them into the value: "AB%" matches
                    ' codes starting with AB, while "AB" alone matches only AB. A % or _ meant
                    ' literally must be escaped by the caller.
                    If TypeOf (spParam.Value) Is String Then
                        alWhereParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' A value of Nothing is not a String, so it takes this equality branch as
                        ' well, together with numbers, dates and Guids.
                        alWhereParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If alWhereParams.Count > 0 Then
                    strSql &= " WHERE " & Join(alWhereParams.ToArray(), " AND ")
                End If
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "ProductAdditional")
                    End Using
                End Using
            Catch eThreadAbort As Threading.ThreadAbortException
                tTrace.Exception(eThreadAbort)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.Fill: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' FillLikeSort(DataSet, String, SqlConnection, SqlTransaction, params SqlParameter())
    ''' </summary>
    ''' <param name="dsDataSet">A typed or non-typed DataSet</param>
    ''' <param name="strOrderBy">The order fields and directions to sort by</param>
    ''' <param name="scConnection">The SqlConnection object used to retrieve records from the database, based on the Where clause</param>
    ''' <param name="stTransaction">The SqlTransaction object used to also retrieve records from the database</param>
    ''' <param name="aspParams">An array of SqlParameter input parameters that specify optional WHERE conditions</param>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ParamArray aspParams As SqlClient.SqlParameter())
        Using tTrace = New modPerformance.TraceObject()
            Try
                Dim strSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim alWhereParams As New List(Of String)

                strSql = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional]"
                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    If TypeOf (spParam.Value) Is String Then
                        alWhereParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        alWhereParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If alWhereParams.Count > 0 Then
                    strSql &= " WHERE " & Join(alWhereParams.ToArray(), " AND ")
                End If
                ' The sort is validated after the WHERE text is built, so the result is the same
                ' text as in FillSort, only with LIKE conditions where values are strings.
                strSql &= " ORDER BY " & ValidatedProductAdditionalOrderBy(strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "ProductAdditional")
                    End Using
                End Using
            Catch eThreadAbort As Threading.ThreadAbortException
                tTrace.Exception(eThreadAbort)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.Fill: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    '''  Fill(DataSet, SqlConnection, SqlTransaction, Guid)
    ''' </summary>
    ''' <param name="dsDataSet">A typed or non-typed DataSet</param>
    ''' <param name="scConnection">The SqlConnection object used to retrieve the database records</param>
    ''' <param name="stTransaction">The SqlTransaction object used to also retrieve the database records</param>
    ''' <param name="guidProductAdditionalID">Parameter used to Fill the dataset</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidProductAdditionalID As Guid)
        Using tTrace = New modPerformance.TraceObject()
            Try
                Dim strSql As String
                ' A lookup by key. An ID that does not exist adds no rows and raises no error.
                strSql = "SELECT [ProductAdditionalID], [ProductLogDateTime], [ProductCode], [FreightCost], [ProductCoOLPercentage], [ProductCoOLDescription], [ProductCoOLLogo], [ProductAdditionalLabelName1], [ProductAdditionalLabelName2], [ProductCreated], [VehicleID] FROM [ProductAdditional] WHERE [ProductAdditionalID] = @ProductAdditionalID"

                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Guid, so the value is sent as a
                    ' uniqueidentifier and compared without string conversion.
                    scCommand.Parameters.AddWithValue("@ProductAdditionalID", guidProductAdditionalID)
                    Using sdaDataAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "ProductAdditional")
                    End Using
                End Using
            Catch eThreadAbort As Threading.ThreadAbortException
                tTrace.Exception(eThreadAbort)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.Fill: Error retrieving data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


#End Region


#Region "Delete Methods"

    ''' <summary>
    ''' Delete for the provided ProductAdditionalID.
    ''' </summary>
    ''' <param name="guidProductAdditionalID">Parameter used to Delete for ProductAdditional table.</param>
    Friend Shared Sub Delete(ByVal guidProductAdditionalID As Guid)
        Using tTrace = New modPerformance.TraceObject()
            Try
                Dim strSql As String
                strSql = "DELETE FROM [ProductAdditional] WHERE [ProductAdditionalID] = @ProductAdditionalID"
                ' This overload opens its own connection from g_strConnectionString, so the delete
                ' runs outside any transaction the caller holds and commits by itself once
                ' ExecuteNonQuery returns. An overload that takes a SqlTransaction makes the
                ' delete part of a larger unit of work.
                Using scConn As New SqlClient.SqlConnection(g_strConnectionString)
                    scConn.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSql, scConn)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@ProductAdditionalID", guidProductAdditionalID)
                        ' The count of affected rows is discarded, so deleting an ID that does not
                        ' exist completes silently.
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' The explicit Close runs only on success. On an exception, disposing the
                    ' connection at End Using closes it instead.
                    scConn.Close()
                End Using
            Catch eThreadAbort As Threading.ThreadAbortException
                tTrace.Exception(eThreadAbort)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.Delete: Error deleting data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Delete(params SqlParameter())
    ''' </summary>
    ''' <param name="aspParams">An array of SqlParameter that are used to indicate which records should be deleted.</param>
    Friend Shared Sub Delete(ParamArray aspParams As SqlClient.SqlParameter())
        Using tTrace = New modPerformance.TraceObject()
            Try
                Dim strSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim alWhereParams As New List(Of String)

                ' The statement starts without a filter; the loop below narrows it.
                strSql = "DELETE FROM [ProductAdditional]"
                ' The connection is opened before the parameter names are checked. A name without
                ' '@' therefore throws while the connection is open, and the Using closes it
                ' again.
                Using scConn As New SqlClient.SqlConnection(g_strConnectionString)
                    scConn.Open()
                    For Each spParam In aspParams
                        If spParam.ParameterName.StartsWith("@") = False Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                        End If
                        alWhereParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    Next
                    If alWhereParams.Count > 0 Then
                        ' With no parameters no WHERE is added and the statement removes every row
                        ' of ProductAdditional. With parameters, every condition is compared with
                        ' = (never LIKE) and joined with AND.
                        strSql &= " WHERE " & Join(alWhereParams.ToArray(), " AND ")
                    End If
                    Using scCommand As New SqlClient.SqlCommand(strSql, scConn)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConn.Close()
                End Using
            Catch eThreadAbort As Threading.ThreadAbortException
                tTrace.Exception(eThreadAbort)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.Delete: Error deleting data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Sub


    ''' <summary>
    ''' Delete for the provided ProductAdditionalID.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection object used to retrieve the database records</param>
    ''' <param name="guidProductAdditionalID">Parameter used to Delete for ProductAdditional table.</param>
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal guidProductAdditionalID As Guid)
        Using tTrace = New modPerformance.TraceObject()
            Try
                Dim strSql As String
                strSql = "DELETE FROM [ProductAdditional] WHERE [ProductAdditionalID] = @ProductAdditionalID"
                ' No transaction is given, so scConnection must already be open, because
                ' ExecuteNonQuery does not open it. It must also have no pending local
                ' transaction, or SqlClient refuses the command.
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@ProductAdditionalID", guidProductAdditionalID)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch eThreadAbort As Threading.ThreadAbortException
                tTrace.Exception(eThreadAbort)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.Delete: Error deleting data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Delete(SqlConnection, SqlParameter())
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection object used to retrieve the database records</param>
    ''' <param name="aspParams">An array of SqlParameter that are used to indicate which records should be deleted.</param>
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ParamArray aspParams As SqlClient.SqlParameter())
        ' Runs on the caller's connection with the same requirements as the Guid overload above:
        ' the connection is open and has no pending transaction.
        Using tTrace = New modPerformance.TraceObject()
            Try
                Dim strSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim alWhereParams As New List(Of String)

                ' An empty ParamArray again produces an unfiltered DELETE, here run on the
                ' caller's connection.
                strSql = "DELETE FROM [ProductAdditional]"
                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    alWhereParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If alWhereParams.Count > 0 Then
                    strSql &= " WHERE " & Join(alWhereParams.ToArray(), " AND ")
                End If
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch eThreadAbort As Threading.ThreadAbortException
                tTrace.Exception(eThreadAbort)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.Delete: Error deleting data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Delete for the provided ProductAdditionalID.
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection object used to retrieve the database records</param>
    ''' <param name="stTransaction">The SqlTransaction object used to also retrieve the database records</param>
    ''' <param name="guidProductAdditionalID">Parameter used to Delete for ProductAdditional table.</param>
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal guidProductAdditionalID As Guid)
        Using tTrace = New modPerformance.TraceObject()
            Try
                Dim strSql As String
                strSql = "DELETE FROM [ProductAdditional] WHERE [ProductAdditionalID] = @ProductAdditionalID"
                ' The delete joins stTransaction, so it is undone if the caller rolls back and
                ' becomes final only when the caller commits.
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@ProductAdditionalID", guidProductAdditionalID)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch eThreadAbort As Threading.ThreadAbortException
                tTrace.Exception(eThreadAbort)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.Delete: Error deleting data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Delete(SqlConnection, SqlTransaction, params SqlParameter())
    ''' </summary>
    ''' <param name="scConnection">The SqlConnection object used to retrieve the database records</param>
    ''' <param name="stTransaction">The SqlTransaction object used to also retrieve the database records</param>
    ''' <param name="aspParams">An array of SqlParameter that are used to indicate which records should be deleted.</param>
    Friend Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ParamArray aspParams As SqlClient.SqlParameter())
        Using tTrace = New modPerformance.TraceObject()
            Try
                Dim strSql As String
                Dim spParam As SqlClient.SqlParameter
                Dim alWhereParams As New List(Of String)

                strSql = "DELETE FROM [ProductAdditional]"
                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    alWhereParams.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If alWhereParams.Count > 0 Then
                    strSql &= " WHERE " & Join(alWhereParams.ToArray(), " AND ")
                End If
                ' Conditions follow the same rules as the other parameter overloads: equality
                ' only, all joined with AND, and nothing is final until the caller commits
                ' stTransaction.
                Using scCommand As New SqlClient.SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch eThreadAbort As Threading.ThreadAbortException
                tTrace.Exception(eThreadAbort)
                Throw
            Catch ex As Exception
                tTrace.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.Delete: Error deleting data from table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region


#Region "Utility methods"

    ''' <summary>
    ''' Finds a row in a typed table that is already loaded, without a database call. The parameters
    ''' become a DataTable.Select filter, which uses DataColumn expression syntax rather than T-SQL.
    ''' Returns the first matching row, or Nothing when none match.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDtProductAdditional, ParamArray aspParams As SqlClient.SqlParameter()) As clsDrProductAdditional
        Using _log = New modPerformance.TraceObject()
            Dim alWhereParams As New List(Of String)
            Try
                Dim spParam As SqlClient.SqlParameter
                Dim drRow As clsDrProductAdditional()
                ' Column names come from Substring(1), which drops only the first character, so
                ' "@ProductCode" filters on ProductCode. Unlike the SQL methods, the name is not
                ' bracketed here.
                For Each spParam In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " + spParam.ParameterName)
                    End If
                    ' Strings are tested before IsNumeric, so a numeric-looking string such as
                    ' "123" is still quoted and compared as text. Single quotes are doubled, so
                    ' O'Neil becomes 'O''Neil'.
                    If TypeOf (spParam.Value) Is String Then
                        alWhereParams.Add(spParam.ParameterName.Substring(1) + " = '" + CStr(spParam.Value).Replace("'", "''") + "'")
                    ElseIf TypeOf (spParam.Value) Is Boolean Then
                        ' CStr of a Boolean gives True or False, which the expression parser reads
                        ' as boolean literals.
                        alWhereParams.Add(spParam.ParameterName.Substring(1) + " = " + CStr(CBool(spParam.Value)))
                    ElseIf TypeOf (spParam.Value) Is Date Then
                        ' Dates go between # signs in month/day/year order, formatted with the
                        ' invariant culture. The seven fractional digits keep the full precision,
                        ' so the match is exact to the tick.
                        alWhereParams.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) + " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        ' The invariant number format writes a decimal point on every machine, so
                        ' 12.5 becomes "FreightCost = 12.5" and never "12,5".
                        alWhereParams.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) + " = {0}", spParam.Value))
                    ElseIf TypeOf (spParam.Value) Is Guid Then
                        ' Guids are written as quoted text in their standard hyphenated form.
                        alWhereParams.Add(spParam.ParameterName.Substring(1) + " = '" + spParam.Value.ToString() + "'")
                    Else
                        ' Any other value type is rejected with its type name rather than
                        ' converted by guesswork.
                        Throw New ApplicationException("Cannot select by data type '" & spParam.Value.GetType().ToString() & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next
                ' With no parameters the joined filter is empty and Select returns every row, so
                ' the table's first row comes back. The cast through Object succeeds only when the
                ' returned array's runtime element type is clsDrProductAdditional; otherwise an
                ' InvalidCastException is raised and then wrapped below.
                drRow = CType(CObj(dtTable.Select(String.Join(" AND ", alWhereParams.ToArray()))), clsDrProductAdditional())
                If drRow Is Nothing OrElse drRow.Length = 0 Then
                    Return Nothing
                End If
                ' When several rows match, only the first element of the array Select returned is
                ' used.
                Return drRow(0)
            Catch eThreadAbort As Threading.ThreadAbortException
                ' The abort is rethrown without being logged or wrapped.
                Throw
            Catch ex As Exception
                _log.Exception(ex)
                Throw New ApplicationException("clsDbProductAdditional.LookupDataRowFromTable: Error filtering data in table ""ProductAdditional"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Lists the only columns accepted for sorting, matching the SELECT column list. A column added
    ''' to the queries must also be added here before callers can sort by it.
    ''' </summary>
    Private Shared ReadOnly s_astrProductAdditionalSortColumns As String() = {"ProductAdditionalID", "ProductLogDateTime", "ProductCode", "FreightCost", "ProductCoOLPercentage", "ProductCoOLDescription", "ProductCoOLLogo", "ProductAdditionalLabelName1", "ProductAdditionalLabelName2", "ProductCreated", "VehicleID"}

    ''' <summary>
    ''' Checks that the sort order only names columns of the ProductAdditional table, each optionally followed by ASC or DESC.
    ''' </summary>
    Private Shared Function ValidatedProductAdditionalOrderBy(ByVal strOrderBy As String) As String
        ' Each comma-separated part is checked on its own: "ProductCode DESC, [FreightCost]"
        ' splits into "ProductCode DESC" and "[FreightCost]", and both pass. A sort string of
        ' Nothing fails at Split, and the calling method's catch wraps the error.
        For Each strPart As String In strOrderBy.Split(","c)
            ' Splitting on spaces and tabs with empty entries removed lets extra whitespace pass.
            ' Each part must then hold one word (a column) or two (a column and a direction).
            Dim astrWords As String() = strPart.Trim().Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            ' Rejects an empty part, so "" or a trailing comma fails, and a part of more than two
            ' words, as in "ProductCode DESC X". It also rejects a name outside the list, compared
            ' case-insensitively after outer brackets are trimmed, and a second word other than
            ' ASC or DESC in any letter case.
            If astrWords.Length = 0 OrElse astrWords.Length > 2 OrElse
               Not s_astrProductAdditionalSortColumns.Contains(astrWords(0).Trim("["c, "]"c), StringComparer.OrdinalIgnoreCase) OrElse
               (astrWords.Length = 2 AndAlso Not (String.Equals(astrWords(1), "ASC", StringComparison.OrdinalIgnoreCase) OrElse String.Equals(astrWords(1), "DESC", StringComparison.OrdinalIgnoreCase))) Then
                Throw New ApplicationException("Invalid sort order: " & strOrderBy)
            End If
        Next
        ' The original text is returned unchanged, brackets and spacing included, once every part
        ' has passed the checks above.
        Return strOrderBy
    End Function


#End Region

End Class

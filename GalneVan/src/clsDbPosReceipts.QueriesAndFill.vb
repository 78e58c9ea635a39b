Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

''' <summary>
''' Implements object for reading and writing to and from the table PosReceipts.
''' </summary>
Partial Public NotInheritable Class clsDbPosReceipts

#Region " Methods "

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Checks that a sort order holds only column names, brackets, commas and sort keywords.
    ''' </summary>
    ''' 
    ''' <param name="strOrderBy">The sort order to check.</param>
    ''' 
    ''' -----------------------------------------------------------------------------
    Private Shared Sub ValidateReceiptsOrderBy(ByVal strOrderBy As String)

        ' Nothing skips the check, and an empty string matches the pattern. The pattern admits a comma-separated list of
        ' plain or bracketed names, optionally dotted, each optionally followed by ASC or
        ' DESC, so "[ReceiptSortOrder]
        ' DESC, ReceiptName" passes while "LEN(ReceiptName)" fails at the parentheses.
        If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, "^\s*(?:(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?:ASC|DESC))?(?:\s*,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?:ASC|DESC))?)*)?\s*$", RegexOptions.IgnoreCase) Then
            ' Every caller runs this check inside its own Try, so this exception is caught by
            ' the caller's general catch and wrapped again with the caller's error prefix; the
            ' text shown here ends up in the inner exception.
            Throw New ApplicationException("Invalid sort order: " & strOrderBy)
        End If

    End Sub

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns typed dataset that contains requested table.
    ''' </summary>
    ''' 
    ''' <param name="scConnection">The connection object to use to perform the query.</param>
    ''' <param name="stTransaction">Optional transaction object if part of transaction.</param>
    ''' 
    ''' <returns>Return clsPosReceipts object containing requested dataset.</returns>
    ''' 
    ''' -----------------------------------------------------------------------------
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, _
                                      ByVal stTransaction As SqlTransaction _
                                     ) As clsDsPosReceipts

        ' Returns every row with no ORDER BY, so the row order is whatever the server produces
        ' and may vary between calls.
        Using objTrace As New modPerformance.TraceObject

            Try

                ' Set up SQL request.
                Dim strSql As String
                strSql = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"

                ' Perform request.
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    ' Sixty seconds doubles the 30-second SqlCommand default. A query that
                    ' runs longer raises a SqlException, which the catch below wraps.
                    scCommand.CommandTimeout = 60
                    ' Fill opens the connection if it is closed and closes it again
                    ' afterwards; a connection that is already open is left open. If the
                    ' connection has an active transaction, stTransaction must be that
                    ' transaction, or SqlClient refuses to run the command.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        GetDataSet = New clsDsPosReceipts
                        ' The table name must stay "PosReceipts" so the rows land in the typed
                        ' table of clsDsPosReceipts and not in a new untyped table.
                        sdaAdapter.Fill(GetDataSet, "PosReceipts")

                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                ' This catch must stay ahead of the general one. The abort is logged and
                ' rethrown as it is, and the runtime would raise it again at the end of any
                ' catch block in any case.
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                ' The original exception is kept as InnerException; only the message gains the
                ' method prefix and the table name.
                Throw New ApplicationException("clsDbPosReceipts.GetDataSet: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
            End Try

        End Using

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns typed dataset that contains requested table.
    ''' </summary>
    ''' 
    ''' <param name="strOrderBy">The name of the sort order column.</param>
    ''' <param name="scConnection">The connection object to use to perform the query.</param>
    ''' <param name="stTransaction">Optional transaction object if part of transaction.</param>
    ''' 
    ''' <returns>Return clsPosReceipts object containing requested dataset.</returns>
    ''' 
    ''' -----------------------------------------------------------------------------
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
                                          ByVal scConnection As SqlConnection, _
                                          ByVal stTransaction As SqlTransaction _
                                         ) As clsDsPosReceipts

        ' Same query as GetDataSet, sorted by strOrderBy. The sort order is checked first, so
        ' a rejected value never reaches the server.
        Using objTrace As New modPerformance.TraceObject

            Try

                ' Validation sits inside the Try, so a rejected sort order reaches the caller
                ' as an ApplicationException wrapped by the catch below.
                ValidateReceiptsOrderBy(strOrderBy)

                ' Set up SQL request.
                Dim strSql As String
                ' strOrderBy goes into the SQL text as it is, so only the check above limits
                ' its characters. It must still name columns of PosReceipts, or the server
                ' rejects the query.
                strSql = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Perform request.
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        GetDataSetSort = New clsDsPosReceipts
                        sdaAdapter.Fill(GetDataSetSort, "PosReceipts")

                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosReceipts.GetDataSet: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
            End Try

        End Using

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns typed dataset that contains filtered table.
    ''' </summary>
    ''' 
    ''' <param name="scConnection">The connection object to use to perform the query.</param>
    ''' <param name="stTransaction">Optional transaction object if part of transaction.</param>
    ''' <param name="aspParams">SqlParameter objects to use in the query.</param>
    ''' 
    ''' <returns>Return clsPosReceipts object containing requested dataset.</returns>
    ''' 
    ''' -----------------------------------------------------------------------------
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, _
                                      ByVal stTransaction As SqlTransaction, _
                                      ByVal ParamArray aspParams As SqlParameter() _
                                     ) As clsDsPosReceipts

        ' Builds one equality condition per parameter; the parameter values are never put into
        ' the SQL text.
        Using objTrace As New modPerformance.TraceObject

            Try

                ' With no parameters no WHERE clause is added, and the whole table comes back.
                ' Several parameters are joined with AND, so a row must match all of them.
                Dim arlFilters As New List(Of String)

                ' Set up SQL request.
                Dim strSql As String
                strSql = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"

                ' Implement WHERE filters.
                For Each spParam As SqlParameter In aspParams

                    ' Add filters.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The column name is the parameter name with '@' trimmed from both ends,
                    ' so "@ReceiptName" becomes "[ReceiptName] = @ReceiptName". Each parameter
                    ' name must therefore name a column of PosReceipts as well as the SQL
                    ' variable that carries the value.
                    arlFilters.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)

                Next

                ' Implement filters...
                If arlFilters.Count > 0 Then strSql &= " WHERE " & Join(arlFilters.ToArray, " AND ")

                ' Perform request.
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' A SqlParameter can belong to only one SqlParameterCollection at a time,
                    ' and disposing the command does not detach it, so callers must build
                    ' fresh parameter objects for every call or AddRange throws an
                    ' ArgumentException.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        GetDataSet = New clsDsPosReceipts
                        sdaAdapter.Fill(GetDataSet, "PosReceipts")

                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosReceipts.GetDataSet: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
            End Try

        End Using

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns typed dataset that contains filtered table.
    ''' </summary>
    ''' 
    ''' <param name="strOrderBy">The name of the sort order column.</param>
    ''' <param name="scConnection">The connection object to use to perform the query.</param>
    ''' <param name="stTransaction">Optional transaction object if part of transaction.</param>
    ''' <param name="aspParams">SqlParameter objects to use in the query.</param>
    ''' 
    ''' <returns>Return clsPosReceipts object containing requested dataset.</returns>
    ''' 
    ''' -----------------------------------------------------------------------------
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
                                          ByVal scConnection As SqlConnection, _
                                          ByVal stTransaction As SqlTransaction, _
                                          ByVal ParamArray aspParams As SqlParameter() _
                                         ) As clsDsPosReceipts

        Using objTrace As New modPerformance.TraceObject

            Try

                Dim arlFilters As New List(Of String)

                ' Set up SQL request.
                Dim strSql As String
                strSql = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"

                ' Implement WHERE filters.
                For Each spParam As SqlParameter In aspParams

                    ' Add filters.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The filter loop runs before the sort check, so a parameter name without
                    ' '@' is reported ahead of an invalid sort order.
                    arlFilters.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)

                Next

                ' Implement filters...
                If arlFilters.Count > 0 Then strSql &= " WHERE " & Join(arlFilters.ToArray, " AND ")
                ' Implement sort orders...
                ValidateReceiptsOrderBy(strOrderBy)
                ' ORDER BY has to follow the WHERE clause, so this append must stay after the
                ' filters are joined.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Perform request.
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The same fresh-parameter rule applies here. The WHERE text refers to
                    ' each ParameterName, so the names added here must stay exactly as they
                    ' were when the filters were built.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        GetDataSetSort = New clsDsPosReceipts
                        sdaAdapter.Fill(GetDataSetSort, "PosReceipts")

                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosReceipts.GetDataSet: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
            End Try

        End Using

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns typed dataset that contains filtered table.
    ''' </summary>
    ''' 
    ''' <param name="scConnection">The connection object to use to perform the query.</param>
    ''' <param name="stTransaction">Optional transaction object if part of transaction.</param>
    ''' <param name="aspParams">SqlParameter objects to use in the query.</param>
    ''' 
    ''' <returns>Return clsPosReceipts object containing requested dataset.</returns>
    ''' 
    ''' -----------------------------------------------------------------------------
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlConnection, _
                                          ByVal stTransaction As SqlTransaction, _
                                          ByVal ParamArray aspParams As SqlParameter() _
                                         ) As clsDsPosReceipts

        ' Like the filtered GetDataSet, except that String values are matched with LIKE and
        ' all other values with '='.
        Using objTrace As New modPerformance.TraceObject

            Try

                Dim arlFilters As New List(Of String)

                ' Set up SQL request.
                Dim strSql As String
                strSql = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"

                ' Implement WHERE filters.
                For Each spParam As SqlParameter In aspParams

                    ' Add filters.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        ' Only String values are compared with LIKE, so the caller puts any
                        ' wildcards in the value itself: "Cust%" matches every name that
                        ' starts with "Cust", and "Customer" with no wildcard matches only
                        ' that text. A literal % or _ in a value also acts as a wildcard
                        ' unless written as [%] or [_].
                        arlFilters.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Non-string values are compared with '='. A DBNull value also takes
                        ' this branch, and with ANSI_NULLS on, a comparison with NULL matches
                        ' no row.
                        arlFilters.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If

                Next

                ' Implement filters...
                If arlFilters.Count > 0 Then strSql &= " WHERE " & Join(arlFilters.ToArray, " AND ")

                ' Perform request.
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        GetDataSetLike = New clsDsPosReceipts
                        sdaAdapter.Fill(GetDataSetLike, "PosReceipts")

                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosReceipts.GetDataSet: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
            End Try

        End Using

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns typed dataset that contains filtered table.
    ''' </summary>
    ''' 
    ''' <param name="strOrderBy">The name of the sort order column.</param>
    ''' <param name="scConnection">The connection object to use to perform the query.</param>
    ''' <param name="stTransaction">Optional transaction object if part of transaction.</param>
    ''' <param name="aspParams">SqlParameter objects to use in the query.</param>
    ''' 
    ''' <returns>Return clsPosReceipts object containing requested dataset.</returns>
    ''' 
    ''' -----------------------------------------------------------------------------
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, _
                                              ByVal scConnection As SqlConnection, _
                                              ByVal stTransaction As SqlTransaction, _
                                              ByVal ParamArray aspParams As SqlParameter() _
                                             ) As clsDsPosReceipts

        Using objTrace As New modPerformance.TraceObject

            Try

                Dim arlFilters As New List(Of String)

                ' Set up SQL request.
                Dim strSql As String
                strSql = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"

                ' Implement WHERE filters.
                For Each spParam As SqlParameter In aspParams

                    ' Add filters.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' String values use LIKE, so wildcards come from the caller's value; any
                    ' other type falls back to '='.
                    If TypeOf spParam.Value Is String Then
                        arlFilters.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        arlFilters.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If

                Next

                ' Implement filters...
                If arlFilters.Count > 0 Then strSql &= " WHERE " & Join(arlFilters.ToArray, " AND ")
                ' Implement sort orders...
                ValidateReceiptsOrderBy(strOrderBy)
                ' The sort is appended after the LIKE and '=' conditions, because ORDER BY
                ' must be the final clause.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Perform request.
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        GetDataSetLikeSort = New clsDsPosReceipts
                        sdaAdapter.Fill(GetDataSetLikeSort, "PosReceipts")

                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosReceipts.GetDataSet: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
            End Try

        End Using

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns typed dataset that contains requested record.
    ''' </summary>
    ''' 
    ''' <param name="scConnection">The connection object to use to perform the query.</param>
    ''' <param name="stTransaction">Optional transaction object if part of transaction.</param>
    ''' <param name="strReceiptName">The receipt name.</param>
    ''' 
    ''' <returns>Return clsPosReceipts object containing requested dataset.</returns>
    ''' 
    ''' -----------------------------------------------------------------------------
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, _
                                      ByVal stTransaction As SqlTransaction, _
                                      ByVal strReceiptName As String _
                                     ) As clsDsPosReceipts

        Using objTrace As New modPerformance.TraceObject

            Try

                ' Set up SQL request.
                Dim strSql As String
                ' The value goes into @ReceiptName and is never concatenated into the SQL
                ' text.
                strSql = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts] WHERE [ReceiptName] = @ReceiptName"

                ' Perform request.
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The name is sent as a parameter, and AddWithValue types a String as
                    ' NVarChar. A Nothing name leaves the parameter without a value; SqlClient
                    ' then fails the command, and the catch below wraps that error.
                    scCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        GetDataSet = New clsDsPosReceipts
                        sdaAdapter.Fill(GetDataSet, "PosReceipts")

                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosReceipts.GetDataSet: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
            End Try

        End Using

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns typed dataset that contains requested record.
    ''' </summary>
    ''' 
    ''' <param name="scConnection">The connection object to use to perform the query.</param>
    ''' <param name="stTransaction">Optional transaction object if part of transaction.</param>
    ''' <param name="strReceiptName">The receipt name.</param>
    ''' 
    ''' <returns>Return clsPosReceipts object containing requested dataset.</returns>
    ''' 
    ''' -----------------------------------------------------------------------------
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, _
                                     ByVal stTransaction As SqlTransaction, _
                                     ByVal strReceiptName As String _
                                    ) As clsDsPosReceipts

        Using objTrace As New modPerformance.TraceObject

            Try

                ' Set up SQL request.
                Dim strSql As String
                ' Same query as GetDataSet for a single name. Nothing here limits the result
                ' to one row, and an empty table means no receipt has that name.
                strSql = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts] WHERE [ReceiptName] = @ReceiptName"

                ' Perform request.
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@ReceiptName", strReceiptName)

                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        GetRecord = New clsDsPosReceipts
                        sdaAdapter.Fill(GetRecord, "PosReceipts")

                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosReceipts.GetRecord: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
            End Try

        End Using

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns typed dataset that contains requested record.
    ''' </summary>
    ''' 
    ''' <param name="scConnection">The connection object to use to perform the query.</param>
    ''' <param name="stTransaction">Optional transaction object if part of transaction.</param>
    ''' <param name="aspParams">SqlParameter objects to use in the query.</param>
    ''' 
    ''' <returns>Return clsPosReceipts object containing requested dataset.</returns>
    ''' 
    ''' -----------------------------------------------------------------------------
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, _
                                     ByVal stTransaction As SqlTransaction, _
                                     ByVal ParamArray aspParams As SqlParameter() _
                                    ) As clsDsPosReceipts

        ' Despite the name, this returns every row that matches all of the conditions, and the
        ' whole table when no parameters are passed.
        Using objTrace As New modPerformance.TraceObject

            Try

                Dim arlFilters As New List(Of String)

                ' Set up SQL request.
                Dim strSql As String
                strSql = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"

                ' Implement WHERE filters.
                For Each spParam As SqlParameter In aspParams

                    ' Add filters.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    arlFilters.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)

                Next

                ' Implement filters...
                If arlFilters.Count > 0 Then strSql &= " WHERE " & Join(arlFilters.ToArray, " AND ")

                ' Perform request.
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        GetRecord = New clsDsPosReceipts
                        sdaAdapter.Fill(GetRecord, "PosReceipts")

                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosReceipts.GetRecord: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
            End Try

        End Using

    End Function

    ''' -----------------------------------------------------------------------------
    ''' <summary>
    ''' Returns typed dataset that contains filtered table.
    ''' </summary>
    ''' 
    ''' <param name="scConnection">The connection object to use to perform the query.</param>
    ''' <param name="stTransaction">Optional transaction object if part of transaction.</param>
    ''' <param name="aspParams">SqlParameter objects to use in the query.</param>
    ''' 
    ''' <returns>Return clsPosReceipts object containing requested dataset.</returns>
    ''' 
    ''' -----------------------------------------------------------------------------
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, _
                                         ByVal stTransaction As SqlTransaction, _
                                         ByVal ParamArray aspParams As SqlParameter() _
                                        ) As clsDsPosReceipts

        ' Can return any number of rows. String parameters match by pattern, so a single
        ' wildcard value such as "%" returns every row with a non-null value in that column.
        Using objTrace As New modPerformance.TraceObject

            Try

                Dim arlFilters As New List(Of String)

                ' Set up SQL request.
                Dim strSql As String
                strSql = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"

                ' Implement WHERE filters.
                For Each spParam As SqlParameter In aspParams

                    ' Add filters.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        arlFilters.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        arlFilters.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If

                Next

                ' Implement filters...
                If arlFilters.Count > 0 Then strSql &= " WHERE " & Join(arlFilters.ToArray, " AND ")

                ' Perform request.
                Using scCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlDataAdapter(scCommand)

                        ' When several rows match, all of them are returned; callers that need
                        ' a single record must check the row count themselves.
                        GetRecordLike = New clsDsPosReceipts
                        sdaAdapter.Fill(GetRecordLike, "PosReceipts")

                    End Using
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosReceipts.GetRecord: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
            End Try

        End Using

    End Function

    ''' -----------------------------------------------------------------------------
    '''  <summary>
    '''  Fills table from database.
    '''  </summary>
    ''' 
    '''  <param name="dsDataSet">Dataset object to fill.</param>
    ''' 
    ''' -----------------------------------------------------------------------------
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)

        ' Opens its own connection from g_strConnectionString, so this read takes part in no
        ' transaction the caller holds, and it needs no open connection from the caller.
        Using objTrace As New modPerformance.TraceObject

            Try

                ' Set up SQL request.
                Dim strSql As String
                strSql = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"

                ' Perform request.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            ' Rows are added to the "PosReceipts" table of dsDataSet, which is
                            ' created if it is absent. Existing rows stay; where the table has
                            ' a primary key, a loaded row with a matching key overwrites the
                            ' existing row instead of adding a duplicate.
                            sdaAdapter.Fill(dsDataSet, "PosReceipts")

                        End Using
                    End Using
                    ' This Close runs only on the success path; End Using closes the
                    ' connection when an exception leaves the block.
                    scConnection.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosReceipts.Fill: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
            End Try

        End Using

    End Sub

    ''' -----------------------------------------------------------------------------
    '''  <summary>
    '''  Fills table from database.
    '''  </summary>
    ''' 
    '''  <param name="dsDataSet">Dataset object to fill.</param>
    '''  <param name="strOrderBy">The name of the sort order column.</param>
    ''' 
    ''' -----------------------------------------------------------------------------
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, _
                               ByVal strOrderBy As String _
                              )

        Using objTrace As New modPerformance.TraceObject

            Try

                ' The check runs before the connection is opened, so a rejected sort order
                ' never opens a connection.
                ValidateReceiptsOrderBy(strOrderBy)

                ' Set up SQL request.
                Dim strSql As String
                strSql = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Perform request.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            sdaAdapter.Fill(dsDataSet, "PosReceipts")

                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosReceipts.Fill: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
            End Try

        End Using

    End Sub

    ''' -----------------------------------------------------------------------------
    '''  <summary>
    '''  Fills table from database.
    '''  </summary>
    ''' 
    '''  <param name="dsDataSet">Dataset object to fill.</param>
    '''  <param name="aspParams">SqlParameter objects to use in the query.</param>
    ''' 
    ''' -----------------------------------------------------------------------------
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, _
                           ByVal ParamArray aspParams As SqlParameter() _
                          )

        ' Adds only the rows that match every parameter to dsDataSet, using a connection of
        ' its own and outside any transaction the caller holds.
        Using objTrace As New modPerformance.TraceObject

            Try

                Dim arlFilters As New List(Of String)

                ' Set up SQL request.
                Dim strSql As String
                strSql = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"

                ' Implement WHERE filters.
                For Each spParam As SqlParameter In aspParams

                    ' Add filters.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    arlFilters.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)

                Next

                ' Implement filters...
                If arlFilters.Count > 0 Then strSql &= " WHERE " & Join(arlFilters.ToArray, " AND ")

                ' Perform request.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        ' These parameters join a command on a new connection, and the
                        ' one-collection rule still holds: pass new SqlParameter objects on
                        ' each call.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            sdaAdapter.Fill(dsDataSet, "PosReceipts")

                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosReceipts.Fill: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
            End Try

        End Using

    End Sub

    ''' -----------------------------------------------------------------------------
    '''  <summary>
    '''  Fills table from database.
    '''  </summary>
    ''' 
    '''  <param name="dsDataSet">Dataset object to fill.</param>
    '''  <param name="strOrderBy">The name of the sort order column.</param>
    '''  <param name="aspParams">SqlParameter objects to use in the query.</param>
    ''' 
    ''' -----------------------------------------------------------------------------
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, _
                               ByVal strOrderBy As String, _
                               ByVal ParamArray aspParams As SqlParameter() _
                              )

        Using objTrace As New modPerformance.TraceObject

            Try

                Dim arlFilters As New List(Of String)

                ' Set up SQL request.
                Dim strSql As String
                strSql = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"

                ' Implement WHERE filters.
                For Each spParam As SqlParameter In aspParams

                    ' Add filters.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    arlFilters.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)

                Next

                ' Implement filters...
                If arlFilters.Count > 0 Then strSql &= " WHERE " & Join(arlFilters.ToArray, " AND ")
                ' Implement sort orders...
                ValidateReceiptsOrderBy(strOrderBy)
                ' The sort clause follows the filters because SQL requires ORDER BY after
                ' WHERE.
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Perform request.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            sdaAdapter.Fill(dsDataSet, "PosReceipts")

                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosReceipts.Fill: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
            End Try

        End Using

    End Sub

    ''' -----------------------------------------------------------------------------
    '''  <summary>
    '''  Fills table from database.
    '''  </summary>
    ''' 
    '''  <param name="dsDataSet">Dataset object to fill.</param>
    '''  <param name="aspParams">SqlParameter objects to use in the query.</param>
    ''' 
    ''' -----------------------------------------------------------------------------
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, _
                               ByVal ParamArray aspParams As SqlParameter() _
                              )

        ' Pattern-matching counterpart of the filtered Fill: String values use LIKE and all
        ' others use '='. It runs on its own connection.
        Using objTrace As New modPerformance.TraceObject

            Try

                Dim arlFilters As New List(Of String)

                ' Set up SQL request.
                Dim strSql As String
                strSql = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"

                ' Implement WHERE filters.
                For Each spParam As SqlParameter In aspParams

                    ' Add filters.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If TypeOf spParam.Value Is String Then
                        ' The caller's value carries the wildcards; without any, LIKE matches
                        ' only the exact text.
                        arlFilters.Add("[" & spParam.ParameterName.Trim("@") & "] LIKE " & spParam.ParameterName)
                    Else
                        arlFilters.Add("[" & spParam.ParameterName.Trim("@") & "] = " & spParam.ParameterName)
                    End If

                Next

                ' Implement filters...
                If arlFilters.Count > 0 Then strSql &= " WHERE " & Join(arlFilters.ToArray, " AND ")

                ' Perform request.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSql, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaAdapter As New SqlDataAdapter(scCommand)

                            ' Merges into whatever dsDataSet already holds under
                            ' "PosReceipts"; clear that table first if only the filtered rows
                            ' should remain.
                            sdaAdapter.Fill(dsDataSet, "PosReceipts")

                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException
                objTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                objTrace.Exception(exError)
                Throw New ApplicationException("clsDbPosReceipts.Fill: Error retrieving data from table ""PosReceipts"": " & exError.Message, exError)
            End Try

        End Using

    End Sub

#End Region

End Class

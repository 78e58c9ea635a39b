Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Partial Public NotInheritable Class clsDbSubOperation

#Region "Retrieve"

#Region "GetDataRow"

    ''' <summary>
    ''' Get one database SubOperation record into a data row, based on a specified list of field names and values, joined together with "AND"
    ''' </summary>
    ''' <param name="aspParams">Array of parameters containing the field names and values to search for. The field name is specified in the left hand side, which is enclosed in square brackets and must be identical
    ''' to database field names. The parameter name in the right hand side must be identical to that specified in the left hand side, with an extra leading "@" in front. i.e. "[Param1] = @Param1"</param>
    ''' <returns>One row of clsDtSubOperation, if found. Returns Nothing if no rows are found.</returns>
    ''' <remarks>Automatically handles empty (null) database values, by returning the default for the data type; 0 for Long, "" for string, etc</remarks>
    Friend Shared Function GetDataRow(ByVal ParamArray aspParams() As SqlParameter) As clsDrSubOperation
        ' The Using blocks open a new connection for each call and close it before returning,
        ' whether the call succeeds or fails. objTimer is disposed on every exit path as well.
        Using objTimer As New TraceObject()
            Dim datRow As clsDrSubOperation = Nothing
            Try
                Dim strSql As String
                Dim p As SqlParameter
                Dim aslWhere As New List(Of String)
                ' Get basic select SQL
                strSql = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation]"
                For Each p In aspParams
                    ' The WHERE text refers to the parameter by its full name, which SQL Server
                    ' requires to begin with "@". The column name is derived by stripping that
                    ' "@", so it is checked before any SQL is built. This exception is raised
                    ' inside the Try, so callers receive it wrapped in a second
                    ' ApplicationException as its InnerException.
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If
                    ' The column name is the parameter name with its "@" removed. For example, a
                    ' parameter named "@fldOperatorCode" produces "[fldOperatorCode] =
                    ' @fldOperatorCode", so parameter names must match column names exactly. A
                    ' DBNull value never matches, because "= NULL" is not true in SQL.
                    aslWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                Next
                ' With no parameters no WHERE clause is added, so the query reads the whole table
                ' and the first row SQL Server yields is returned.
                If aslWhere.Count > 0 Then
                    strSql &= " WHERE " & String.Join(" AND ", aslWhere.ToArray())
                End If
                Using data As New SqlConnection(g_strConnectionString)
                    data.Open()
                    Using cmd As New SqlCommand(strSql, data)
                        ' The timeout is in seconds. A query still running after 60 seconds raises
                        ' a SqlException, which reaches the caller wrapped in an
                        ' ApplicationException.
                        cmd.CommandTimeout = 60
                        ' A SqlParameter can belong to only one command's parameter collection at
                        ' a time, so each call needs parameter objects that are not already added
                        ' to another command. The same objects supply both the names used in the
                        ' WHERE text built above and the values sent here, so they must not be
                        ' renamed in between.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            Using dt As New clsDtSubOperation
                                ' Fill matches result columns to the columns of clsDtSubOperation
                                ' by name. Under the adapter's default settings, a name in the
                                ' SELECT text that the table lacks is added as an extra column
                                ' rather than filling a typed one.
                                da.Fill(dt)
                                If dt.Rows.Count > 0 Then
                                    ' Only the first row is kept and any further matches are
                                    ' discarded. With no ORDER BY, SQL Server decides which row
                                    ' comes first. When nothing matches, datRow stays Nothing.
                                    datRow = CType(dt.Rows(0), clsDrSubOperation)
                                End If
                            End Using
                        End Using
                    End Using
                    data.Close()
                End Using
            Catch exThr As Threading.ThreadAbortException
                ' ThreadAbortException is passed to objTimer.Exception and then rethrown unchanged
                ' with "Throw", which keeps its type and stack trace.
                objTimer.Exception(exThr)
                Throw
            Catch ex As Exception
                ' Every other failure is passed to objTimer.Exception and then rethrown as an
                ' ApplicationException. This covers the validation exceptions above, a failed
                ' connection and a timeout. The new message is prefixed with the method name and
                ' the InnerException holds the original.
                objTimer.Exception(ex)
                Throw New ApplicationException(String.Concat("clsDbSubOperation.GetDataRow: Error retrieving data from table ""SubOperation"": ", ex.Message), ex)
            End Try
            GetDataRow = datRow
        End Using
    End Function
    ''' <summary>
    ''' Get one database SubOperation record into a data row, based on a specified list of field names and values, joined together with "AND"
    ''' </summary>
    ''' <param name="aspParams">Array of parameters containing the field names and values to search for. The field name is specified in the left hand side, which is enclosed in square brackets and must be identical
    ''' to database field names. The parameter name in the right hand side must be identical to that specified in the left hand side, with an extra leading "@" in front.
    ''' Additionally, if the value of the parameter is a [String], the LIKE condition will be used in the SQL statement, otherwise an equals sign is used. i.e. "[Param1] LIKE @Param1"</param>
    ''' <returns>One row of clsDtSubOperation, if found. Returns Nothing if no rows are found.</returns>
    ''' <remarks>Automatically handles empty (null) database values, by returning the default for the data type; 0 for Long, "" for string, etc</remarks>
    Friend Shared Function GetDataRowLike(ByVal ParamArray aspParams() As SqlParameter) As clsDrSubOperation
        ' This behaves like GetDataRow(ParamArray) except that string values are compared with
        ' LIKE. Parameters of other types keep "=", so one call can mix pattern and exact
        ' conditions, all joined with AND.
        Using objTimer As New TraceObject()
            Dim datRow As clsDrSubOperation = Nothing
            Try
                Dim strSql As String
                Dim p As SqlParameter
                Dim aslWhere As New List(Of String)
                ' Get basic select SQL
                strSql = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation]"
                For Each p In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If
                    ' Only a value whose runtime type is String switches to LIKE. Long, Date,
                    ' Boolean and DBNull.Value all fall through to "=". The caller supplies any
                    ' wildcards: a value of "ABC%" matches "ABC123", while "ABC" with no wildcard
                    ' behaves as an exact match. Characters such as "_", "%" and "[" inside the
                    ' value act as wildcards, not literals.
                    If TypeOf p.Value Is String Then
                        aslWhere.Add("[" & p.ParameterName.Trim("@"c) & "] LIKE " & p.ParameterName)
                    Else
                        aslWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                    End If
                Next
                If aslWhere.Count > 0 Then
                    strSql &= " WHERE " & String.Join(" AND ", aslWhere.ToArray())
                End If
                Using data As New SqlConnection(g_strConnectionString)
                    data.Open()
                    Using cmd As New SqlCommand(strSql, data)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            Using dt As New clsDtSubOperation
                                da.Fill(dt)
                                If dt.Rows.Count > 0 Then
                                    datRow = CType(dt.Rows(0), clsDrSubOperation)
                                End If
                            End Using
                        End Using
                    End Using
                    data.Close()
                End Using
            Catch exThr As Threading.ThreadAbortException
                objTimer.Exception(exThr)
                Throw
            Catch ex As Exception
                objTimer.Exception(ex)
                Throw New ApplicationException(String.Concat("clsDbSubOperation.GetDataRow: Error retrieving data from table ""SubOperation"": ", ex.Message), ex)
            End Try
            GetDataRowLike = datRow
        End Using
    End Function

    ''' <summary>
    ''' Get one database SubOperation record into a data row, based on the Primary Key fields of the table
    ''' </summary>
    ''' <param name="lngfldSubOperationID">SubOperationID - Primary key field</param>
    ''' <returns>One row of clsDtSubOperation, if found. Returns Nothing if no rows are found.</returns>
    Friend Shared Function GetDataRow(ByVal lngfldSubOperationID As Long) As clsDrSubOperation
        ' There is no input check: any Long, including 0 or a negative value, is sent as is.
        ' Nothing is returned when no row has that ID.
        Using objTimer As New TraceObject()
            Dim datRow As clsDrSubOperation = Nothing
            Try
                Dim strSql As String
                strSql = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation] WHERE [fldSubOperationID] = @fldSubOperationID"
                Using data As New SqlConnection(g_strConnectionString)
                    data.Open()
                    Using cmd As New SqlCommand(strSql, data)
                        cmd.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the Long argument, which maps to
                        ' bigint.
                        cmd.Parameters.AddWithValue("@fldSubOperationID", lngfldSubOperationID)
                        Using da As New SqlDataAdapter(cmd)
                            Using dt As New clsDtSubOperation
                                da.Fill(dt)
                                If dt.Rows.Count > 0 Then
                                    datRow = CType(dt.Rows(0), clsDrSubOperation)
                                End If
                            End Using
                        End Using
                    End Using
                    data.Close()
                End Using
            Catch exThr As Threading.ThreadAbortException
                objTimer.Exception(exThr)
                Throw
            Catch ex As Exception
                objTimer.Exception(ex)
                Throw New ApplicationException(String.Concat("clsDbSubOperation.GetDataRow: Error retrieving data from table ""SubOperation"": ", ex.Message), ex)
            End Try
            Return datRow
        End Using
    End Function

#End Region

#Region "GetDataTable"

    ''' <summary>
    ''' Get all records from table SubOperation
    ''' </summary>
    ''' <returns>A data table containing the selected data</returns>
    ''' <remarks>Automatically handles empty (null) database values, by returning the default for the data type; 0 for Long, "" for string, etc</remarks>
    Friend Shared Function GetDataTable() As clsDtSubOperation
        ' This returns every row in the table, in whatever order SQL Server returns them, since no
        ' ORDER BY is given. An empty table yields an empty clsDtSubOperation, not Nothing.
        Using objTimer As New TraceObject()
            Dim dt As clsDtSubOperation
            Try
                Dim strSql As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation]"
                Using data As New SqlConnection(g_strConnectionString)
                    data.Open()
                    Using cmd As New SqlCommand(strSql, data)
                        cmd.CommandTimeout = 60
                        Using da As New SqlDataAdapter(cmd)
                            ' The table is created inside the adapter block but not disposed here;
                            ' the caller owns the returned table.
                            dt = New clsDtSubOperation
                            da.Fill(dt)
                        End Using
                    End Using
                    data.Close()
                End Using
            Catch exThr As Threading.ThreadAbortException
                objTimer.Exception(exThr)
                Throw
            Catch ex As Exception
                objTimer.Exception(ex)
                Throw New ApplicationException(String.Concat("clsDbSubOperation.GetDataTable: Error retrieving data from table ""SubOperation"": ", ex.Message), ex)
            End Try
            Return dt
        End Using
    End Function

    ''' <summary>
    ''' Get all records from table SubOperation
    ''' </summary>
    ''' <param name="strOrderBy">Order by clause, as a comma separated string of fields to be ordered by</param>
    ''' <returns>A data table containing the selected data</returns>
    ''' <remarks>Automatically handles empty (null) database values, by returning the default for the data type; 0 for Long, "" for string, etc</remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtSubOperation
        ' This sorts the whole table. The sort clause is checked before any connection is opened,
        ' so an invalid clause costs no round trip to the server.
        Using objTimer As New TraceObject()
            Dim dt As clsDtSubOperation
            Try
                ' ORDER BY text cannot be sent as a SQL parameter, so it is concatenated into the
                ' SQL and must pass this pattern first. Only a comma-separated list of column
                ' names, each plain or bracketed, optionally dotted and followed by ASC or DESC, is
                ' accepted. So "[fldSubOperationDate] DESC, fldSubOperationID" passes, while
                ' anything with parentheses, quotes, semicolons, hyphens or further words is
                ' rejected. An empty string fails because the pattern needs at least one column.
                If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then
                    Throw New ApplicationException("Invalid order by clause: " & strOrderBy)
                End If
                Dim strSql As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation] ORDER BY " & strOrderBy
                Using data As New SqlConnection(g_strConnectionString)
                    data.Open()
                    Using cmd As New SqlCommand(strSql, data)
                        cmd.CommandTimeout = 60
                        Using da As New SqlDataAdapter(cmd)
                            dt = New clsDtSubOperation
                            da.Fill(dt)
                        End Using
                    End Using
                    data.Close()
                End Using
            Catch exThr As Threading.ThreadAbortException
                objTimer.Exception(exThr)
                Throw
            Catch ex As Exception
                objTimer.Exception(ex)
                Throw New ApplicationException(String.Concat("clsDbSubOperation.GetDataTable: Error retrieving data from table ""SubOperation"": ", ex.Message), ex)
            End Try
            Return dt
        End Using
    End Function

    ''' <summary>
    ''' Get selected records from table SubOperation into a data table, based on a specified list of field names and values, joined together with "AND"
    ''' </summary>
    ''' <param name="aspParams">Array of parameters containing the field names and values to search for. The field name is specified in the left hand side, which is enclosed in square brackets and must be identical
    ''' to database field names. The parameter name in the right hand side must be identical to that specified in the left hand side, with an extra leading "@" in front. i.e. "[Param1] = @Param1"</param>
    ''' <returns>A data table containing the selected data</returns>
    ''' <remarks>Automatically handles empty (null) database values, by returning the default for the data type; 0 for Long, "" for string, etc</remarks>
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As SqlParameter) As clsDtSubOperation
        ' This is an exact-match filter that returns all matching rows; with no parameters every
        ' row is returned. An empty result is an empty table, not Nothing.
        Using objTimer As New TraceObject()
            Dim dt As clsDtSubOperation
            Try
                Dim strSql As String
                Dim p As SqlParameter
                Dim aslWhere As New List(Of String)
                ' Get basic select SQL
                strSql = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation]"
                For Each p In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If
                    aslWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                Next
                If aslWhere.Count > 0 Then
                    strSql &= " WHERE " & String.Join(" AND ", aslWhere.ToArray())
                End If
                Using data As New SqlConnection(g_strConnectionString)
                    data.Open()
                    Using cmd As New SqlCommand(strSql, data)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            dt = New clsDtSubOperation
                            da.Fill(dt)
                        End Using
                    End Using
                    data.Close()
                End Using
            Catch exThr As Threading.ThreadAbortException
                objTimer.Exception(exThr)
                Throw
            Catch ex As Exception
                objTimer.Exception(ex)
                Throw New ApplicationException(String.Concat("clsDbSubOperation.GetDataTable: Error retrieving data from table ""SubOperation"": ", ex.Message), ex)
            End Try
            Return dt
        End Using
    End Function

    ''' <summary>
    ''' Get selected records from table SubOperation into a data table, based on a specified list of field names and values, joined together with "AND"
    ''' </summary>
    ''' <param name="strOrderBy">Order by clause, as a comma separated string of fields to be ordered by</param>
    ''' <param name="aspParams">Array of parameters containing the field names and values to search for. The field name is specified in the left hand side, which is enclosed in square brackets and must be identical
    ''' to database field names. The parameter name in the right hand side must be identical to that specified in the left hand side, with an extra leading "@" in front. i.e. "[Param1] = @Param1"</param>
    ''' <returns>A data table containing the selected data</returns>
    ''' <remarks>Automatically handles empty (null) database values, by returning the default for the data type; 0 for Long, "" for string, etc</remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtSubOperation
        ' This combines the exact-match filter of GetDataTable with the validated sort clause, and
        ' WHERE always precedes ORDER BY in the built text. For example, parameter
        ' "@fldOperatorCode" and clause "fldSubOperationDate DESC" give "WHERE [fldOperatorCode] =
        ' @fldOperatorCode ORDER BY fldSubOperationDate DESC".
        Using objTimer As New TraceObject()
            Dim dt As clsDtSubOperation
            Try
                Dim strSql As String
                Dim p As SqlParameter
                Dim aslWhere As New List(Of String)
                ' Get basic select SQL
                strSql = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation]"
                For Each p In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If
                    aslWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                Next
                If aslWhere.Count > 0 Then
                    strSql &= " WHERE " & String.Join(" AND ", aslWhere.ToArray())
                End If
                ' This is validated after the WHERE clause is built, so a parameter without "@" is
                ' reported before a bad sort clause. The pattern and rules are the same as in the
                ' other sort methods.
                If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then
                    Throw New ApplicationException("Invalid order by clause: " & strOrderBy)
                End If
                strSql &= " ORDER BY " & strOrderBy
                Using data As New SqlConnection(g_strConnectionString)
                    data.Open()
                    Using cmd As New SqlCommand(strSql, data)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            dt = New clsDtSubOperation
                            da.Fill(dt)
                        End Using
                    End Using
                    data.Close()
                End Using
            Catch exThr As Threading.ThreadAbortException
                objTimer.Exception(exThr)
                Throw
            Catch ex As Exception
                objTimer.Exception(ex)
                Throw New ApplicationException(String.Concat("clsDbSubOperation.GetDataTable: Error retrieving data from table ""SubOperation"": ", ex.Message), ex)
            End Try
            Return dt
        End Using
    End Function

    ''' <summary>
    ''' Get selected records from table SubOperation into a data table, based on a specified list of field names and values, joined together with "AND"
    ''' </summary>
    ''' <param name="aspParams">Array of parameters containing the field names and values to search for. The field name is specified in the left hand side, which is enclosed in square brackets and must be identical
    ''' to database field names. The parameter name in the right hand side must be identical to that specified in the left hand side, with an extra leading "@" in front.
    ''' Additionally, if the value of the parameter is a [String], the LIKE condition will be used in the SQL statement, otherwise an equals sign is used. i.e. "[Param1] LIKE @Param1"</param>
    ''' <returns>A data table containing the selected data</returns>
    ''' <remarks>Automatically handles empty (null) database values, by returning the default for the data type; 0 for Long, "" for string, etc</remarks>
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As clsDtSubOperation
        ' This works like GetDataTable(ParamArray), but string values are compared with LIKE, so
        ' they may carry wildcards. Non-string values still use "=".
        Using objTimer As New TraceObject()
            Dim dt As clsDtSubOperation
            Try
                Dim strSql As String
                Dim p As SqlParameter
                Dim aslWhere As New List(Of String)
                ' Get basic select SQL
                strSql = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation]"
                For Each p In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If
                    If TypeOf p.Value Is String Then
                        aslWhere.Add("[" & p.ParameterName.Trim("@"c) & "] LIKE " & p.ParameterName)
                    Else
                        aslWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                    End If
                Next
                If aslWhere.Count > 0 Then
                    strSql &= " WHERE " & String.Join(" AND ", aslWhere.ToArray())
                End If
                Using data As New SqlConnection(g_strConnectionString)
                    data.Open()
                    Using cmd As New SqlCommand(strSql, data)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            dt = New clsDtSubOperation
                            da.Fill(dt)
                        End Using
                    End Using
                    data.Close()
                End Using
            Catch exThr As Threading.ThreadAbortException
                objTimer.Exception(exThr)
                Throw
            Catch ex As Exception
                objTimer.Exception(ex)
                Throw New ApplicationException(String.Concat("clsDbSubOperation.GetDataTable: Error retrieving data from table ""SubOperation"": ", ex.Message), ex)
            End Try
            Return dt
        End Using
    End Function

    ''' <summary>
    ''' Get selected records from table SubOperation into a data table, based on a specified list of field names and values, joined together with "AND"
    ''' </summary>
    ''' <param name="strOrderBy">Order by clause, as a comma separated string of fields to be ordered by</param>
    ''' <param name="aspParams">Array of parameters containing the field names and values to search for. The field name is specified in the left hand side, which is enclosed in square brackets and must be identical
    ''' to database field names. The parameter name in the right hand side must be identical to that specified in the left hand side, with an extra leading "@" in front.
    ''' Additionally, if the value of the parameter is a [String], the LIKE condition will be used in the SQL statement, otherwise an equals sign is used. i.e. "[Param1] LIKE @Param1"</param>
    ''' <returns>A data table containing the selected data</returns>
    ''' <remarks>Automatically handles empty (null) database values, by returning the default for the data type; 0 for Long, "" for string, etc</remarks>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtSubOperation
        ' This applies the LIKE filter and then the validated sort clause, in that order. String
        ' values may carry wildcards, as in GetDataTableLike.
        Using objTimer As New TraceObject()
            Dim dt As clsDtSubOperation
            Try
                Dim strSql As String
                Dim p As SqlParameter
                Dim aslWhere As New List(Of String)
                ' Get basic select SQL
                strSql = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation]"
                For Each p In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If
                    If TypeOf p.Value Is String Then
                        aslWhere.Add("[" & p.ParameterName.Trim("@"c) & "] LIKE " & p.ParameterName)
                    Else
                        aslWhere.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                    End If
                Next
                If aslWhere.Count > 0 Then
                    strSql &= " WHERE " & String.Join(" AND ", aslWhere.ToArray())
                End If
                If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then
                    Throw New ApplicationException("Invalid order by clause: " & strOrderBy)
                End If
                strSql &= " ORDER BY " & strOrderBy
                Using data As New SqlConnection(g_strConnectionString)
                    data.Open()
                    Using cmd As New SqlCommand(strSql, data)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            dt = New clsDtSubOperation
                            da.Fill(dt)
                        End Using
                    End Using
                    data.Close()
                End Using
            Catch exThr As Threading.ThreadAbortException
                objTimer.Exception(exThr)
                Throw
            Catch ex As Exception
                objTimer.Exception(ex)
                Throw New ApplicationException(String.Concat("clsDbSubOperation.GetDataTable: Error retrieving data from table ""SubOperation"": ", ex.Message), ex)
            End Try
            Return dt
        End Using
    End Function

    ''' <summary>
    ''' Get selected records from table SubOperation into a data table, based on the Primary Key fields of the table
    ''' </summary>
    ''' <param name="lngfldSubOperationID">SubOperationID - Primary key field</param>
    ''' <returns>A data table containing the selected data</returns>
    ''' <remarks>Automatically handles empty (null) database values, by returning the default for the data type; 0 for Long, "" for string, etc</remarks>
    Friend Shared Function GetDataTable(ByVal lngfldSubOperationID As Long) As clsDtSubOperation
        ' This filters on fldSubOperationID and returns a table, not a row, so no match gives an
        ' empty table rather than Nothing.
        Using objTimer As New TraceObject()
            Dim dt As clsDtSubOperation
            Try
                Dim strSql As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation] WHERE [fldSubOperationID] = @fldSubOperationID"
                Using data As New SqlConnection(g_strConnectionString)
                    data.Open()
                    Using cmd As New SqlCommand(strSql, data)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddWithValue("@fldSubOperationID", lngfldSubOperationID)
                        Using da As New SqlDataAdapter(cmd)
                            dt = New clsDtSubOperation
                            da.Fill(dt)
                        End Using
                    End Using
                    data.Close()
                End Using
            Catch exThr As Threading.ThreadAbortException
                objTimer.Exception(exThr)
                Throw
            Catch ex As Exception
                objTimer.Exception(ex)
                Throw New ApplicationException(String.Concat("clsDbSubOperation.GetDataTable: Error retrieving data from table ""SubOperation"": ", ex.Message), ex)
            End Try
            Return dt
        End Using
    End Function

    ''' <summary>
    ''' Get selected records from table SubOperation into a data table, based on the Primary Key fields of the table
    ''' </summary>
    ''' <param name="strOrderBy">Order by clause, as a comma separated string of fields to be ordered by</param>
    ''' <param name="lngfldSubOperationID">SubOperationID - Primary key field</param>
    ''' <returns>A data table containing the selected data</returns>
    ''' <remarks>Automatically handles empty (null) database values, by returning the default for the data type; 0 for Long, "" for string, etc</remarks>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal lngfldSubOperationID As Long) As clsDtSubOperation
        ' The sort clause is checked against the same pattern before any connection is opened.
        Using objTimer As New TraceObject()
            Dim dt As clsDtSubOperation
            Try
                If strOrderBy Is Nothing OrElse Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?i:ASC|DESC))?\s*)*$") Then
                    Throw New ApplicationException("Invalid order by clause: " & strOrderBy)
                End If
                Dim strSql As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation] WHERE [fldSubOperationID] = @fldSubOperationID ORDER BY " & strOrderBy
                Using data As New SqlConnection(g_strConnectionString)
                    data.Open()
                    Using cmd As New SqlCommand(strSql, data)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddWithValue("@fldSubOperationID", lngfldSubOperationID)
                        Using da As New SqlDataAdapter(cmd)
                            dt = New clsDtSubOperation
                            da.Fill(dt)
                        End Using
                    End Using
                    data.Close()
                End Using
            Catch exThr As Threading.ThreadAbortException
                objTimer.Exception(exThr)
                Throw
            Catch ex As Exception
                objTimer.Exception(ex)
                Throw New ApplicationException(String.Concat("clsDbSubOperation.GetDataTable: Error retrieving data from table ""SubOperation"": ", ex.Message), ex)
            End Try
            Return dt
        End Using
    End Function

#End Region

#Region "GetDataSet"

    ''' <summary>
    ''' Get all records from table SubOperation into a SubOperation data set
    ''' </summary>
    ''' <returns>A dataset containing the selected data</returns>
    ''' <remarks>Automatically handles empty (null) database values, by returning the default for the data type; 0 for Long, "" for string, etc</remarks>
    Friend Shared Function GetDataSet() As clsDsSubOperation
        ' This fills the data set with every row of the table in one query, with no filter and no
        ' ORDER BY.
        Using objTimer As New TraceObject()
            Dim ds As clsDsSubOperation
            Try
                Dim strSql As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation]"
                Using data As New SqlConnection(g_strConnectionString)
                    data.Open()
                    Using cmd As New SqlCommand(strSql, data)
                        cmd.CommandTimeout = 60
                        Using da As New SqlDataAdapter(cmd)
                            ds = New clsDsSubOperation
                            ' "SubOperation" is the source-table name for Fill. Rows go into the
                            ' data set table of that name, and a table with that name is created
                            ' if the data set does not already hold one.
                            da.Fill(ds, "SubOperation")
                        End Using
                    End Using
                    data.Close()
                End Using
            Catch exThr As Threading.ThreadAbortException
                objTimer.Exception(exThr)
                Throw
            Catch ex As Exception
                objTimer.Exception(ex)
                Throw New ApplicationException(String.Concat("clsDbSubOperation.GetDataSet: Error retrieving data from table ""SubOperation"": ", ex.Message), ex)
            End Try
            Return ds
        End Using
    End Function

#End Region

#End Region

End Class

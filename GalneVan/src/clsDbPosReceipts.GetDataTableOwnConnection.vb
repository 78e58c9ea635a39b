' Reads rows of the PosReceipts table into clsDrPosReceipts, clsDtPosReceipts or clsDsPosReceipts
' objects, opening a new SqlConnection from g_strConnectionString on each call and closing it
' before returning. Every read selects the same three columns, ReceiptName, ReceiptSortOrder and
' ReceiptXslt. Filtered overloads build their WHERE clause from the names of the SqlParameter
' objects passed in, comparing each column with "=", or with LIKE for string values in the Like
' variants. Sorted overloads pass their sort text through ValidatedOrderBy before it is appended.
' Every failure is logged through a TraceObject and rethrown, wrapped in an ApplicationException
' except for thread aborts.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosReceipts

    '#########################################################################################################
    ' CRUD (Create, Read, Update and Delete) data access methods.
    '#########################################################################################################

    ' **************************************************************
    '
    ' Read methods
    '
    ' **************************************************************

    ' Only column names, brackets, commas, dots and sort directions are allowed in a sort expression.
    Private Shared Function ValidatedOrderBy(strOrderBy As String) As String
        ' Nothing and an empty string give (SELECT NULL), a sort in no set order.
        If String.IsNullOrEmpty(strOrderBy) Then Return "(SELECT NULL)"
        ' Each comma-separated item is a column name, plain or bracketed and optionally dotted, followed by nothing or by ASC or DESC. So
        ' "[ReceiptSortOrder] DESC, [ReceiptName]" passes, while any quote, semicolon, dash,
        ' parenthesis or other word is rejected.
        If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*((\w+|\[[\w\s]+\])(\.(\w+|\[[\w\s]+\]))*(\s+(ASC|DESC))?(\s*,\s*(\w+|\[[\w\s]+\])(\.(\w+|\[[\w\s]+\]))*(\s+(ASC|DESC))?)*)?\s*$", Text.RegularExpressions.RegexOptions.IgnoreCase) Then
            ' Callers build the SQL inside their Try block, so this exception reaches the caller
            ' wrapped once more by their catch, with the method and table prefix in front of this
            ' message.
            Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
        End If
        ' An accepted expression is returned exactly as given, so spacing and letter case pass
        ' through, e.g. "receiptname desc" is appended as written.
        Return strOrderBy
    End Function

    ' Read Methods - Returns clsDrPosReceipts
    ' **************************************************************
    Friend Shared Function GetDataRow(ParamArray aspParams() As SqlParameter) As clsDrPosReceipts

        ' The trace object spans the whole call so that both catch blocks below can log through it
        ' before the exception leaves the method.
        Using trace As New TraceObject

            ' This stays Nothing when the query returns no rows, and that is what the caller gets
            ' back.
            Dim drData As clsDrPosReceipts = Nothing

            Try

                ' Build the where clause.
                Dim aslWhere As New List(Of String)
                ' Only the table name and the three column names are literal here. Filter values
                ' never enter the SQL text; they travel only as parameters.
                Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"
                For Each parm As SqlParameter In aspParams
                    ' The parameter name doubles as the column name. Without the leading '@' the
                    ' text would not be a valid SQL parameter reference, so such a name is refused
                    ' before any SQL runs.
                    If Not parm.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parm.ParameterName)
                    ' "@ReceiptName" becomes "[ReceiptName] = @ReceiptName". Trim removes every
                    ' '@' at either end, so the bracketed column name is what is left of the
                    ' parameter name.
                    aslWhere.Add("[" & parm.ParameterName.Trim("@"c) & "] = " & parm.ParameterName)
                Next
                ' With no parameters there is no WHERE, and the whole table is read. Two
                ' parameters give e.g. "WHERE [ReceiptName] = @ReceiptName AND [ReceiptSortOrder]
                ' = @ReceiptSortOrder", so a row must match all of them.
                If aslWhere.Count > 0 Then strSql &= " WHERE " & Join(aslWhere.ToArray, " AND ")

                ' The connection belongs to this call alone. It is opened here and released by the
                ' Using block even when Fill throws.
                Using con As New SqlClient.SqlConnection(g_strConnectionString)
                    con.Open()
                    Using cmd As New SqlClient.SqlCommand(strSql, con)
                        ' Sixty seconds, counted in seconds as SqlCommand defines it, replacing
                        ' the library default of 30.
                        cmd.CommandTimeout = 60
                        ' The caller's SqlParameter objects supply the values for the placeholders
                        ' written into the WHERE text above, matched by the same names.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            Using dt As New clsDtPosReceipts
                                da.Fill(dt)
                                If dt.Rows.Count > 0 Then
                                    ' Only the first returned row is kept and any further matches
                                    ' are dropped. The query has no ORDER BY, so when several rows
                                    ' match, which one comes first is not set.
                                    drData = dt.Rows(0)
                                Else
                                    'No match
                                End If
                            End Using
                        End Using
                    End Using
                    ' The connection is closed here only when the block ends normally. On an
                    ' exception the Using block disposes it instead.
                    con.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' A thread abort is logged and rethrown with Throw, which keeps its type and stack
                ' instead of turning it into an ApplicationException.
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                ' Every other failure is wrapped, with the original kept as InnerException and its
                ' message appended after the method and table prefix.
                Throw New ApplicationException("clsDbPosReceipts.GetDataRow: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

            ' The caller gets either Nothing or the first matching row, never an empty row.
            Return drData

        End Using

    End Function

    ''' <summary>
    ''' Works like GetDataRow with parameters, except that string values are matched as LIKE
    ''' patterns. The first row of the result is kept, or Nothing is returned when there are none.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ParamArray aspParams() As SqlParameter) As clsDrPosReceipts

        Using trace As New TraceObject

            Dim drData As clsDrPosReceipts = Nothing

            Try
                ' Build the where clause.
                Dim aslWhere As New List(Of String)
                Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"
                For Each parm As SqlParameter In aspParams
                    If Not parm.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parm.ParameterName)
                    ' Only a value whose runtime type is String gives LIKE, so "Till%" matches
                    ' every name starting with "Till". An Integer, Nothing or DBNull.Value is not
                    ' a String, so those keep "=".
                    If TypeOf parm.Value Is String Then
                        aslWhere.Add("[" & parm.ParameterName.Trim("@"c) & "] LIKE " & parm.ParameterName)
                    Else
                        aslWhere.Add("[" & parm.ParameterName.Trim("@"c) & "] = " & parm.ParameterName)
                    End If
                Next
                If aslWhere.Count > 0 Then strSql &= " WHERE " & Join(aslWhere.ToArray, " AND ")

                Using con As New SqlClient.SqlConnection(g_strConnectionString)
                    con.Open()
                    Using cmd As New SqlClient.SqlCommand(strSql, con)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            Using dt As New clsDtPosReceipts
                                da.Fill(dt)
                                If dt.Rows.Count > 0 Then
                                    ' As in GetDataRow, a pattern matching several rows still
                                    ' yields just one, with no ORDER BY to decide which.
                                    drData = dt.Rows(0)
                                Else
                                    'No match
                                End If
                            End Using
                        End Using
                    End Using
                    con.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosReceipts.GetDataRow: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

            Return drData

        End Using

    End Function

    ''' <summary>
    ''' The WHERE clause here is fixed. A single String argument resolves to this overload rather
    ''' than the SqlParameter ParamArray one.
    ''' </summary>
    Friend Shared Function GetDataRow(strReceiptName As String) As clsDrPosReceipts

        Using trace As New TraceObject

            Dim drData As clsDrPosReceipts = Nothing

            Try

                Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts] WHERE [ReceiptName] = @ReceiptName"
                Using con As New SqlClient.SqlConnection(g_strConnectionString)
                    con.Open()
                    Using cmd As New SqlClient.SqlCommand(strSql, con)
                        cmd.CommandTimeout = 60
                        ' AddWithValue takes the parameter type from the runtime value, so a
                        ' String gives an NVarChar parameter.
                        cmd.Parameters.AddWithValue("@ReceiptName", strReceiptName)
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            Using dt As New clsDtPosReceipts
                                da.Fill(dt)
                                If dt.Rows.Count > 0 Then
                                    drData = dt.Rows(0)
                                Else
                                    'No match
                                End If
                            End Using
                        End Using
                    End Using
                    con.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosReceipts.GetDataRow: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

            Return drData

        End Using

    End Function

    ' **************************************************************

    ' Read Methods - Returns clsDtPosReceipts
    ' **************************************************************
    Friend Shared Function GetDataTable() As clsDtPosReceipts

        ' With no filter and no sort, every row of the table is returned, in whatever order the
        ' server produces.
        Using trace As New TraceObject

            ' This is assigned only inside the Try. Any failure leaves through a Throw, so the
            ' Return below is reached only after a successful Fill.
            Dim dtData As clsDtPosReceipts

            Try

                Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"
                Using con As New SqlClient.SqlConnection(g_strConnectionString)
                    con.Open()
                    Using cmd As New SqlClient.SqlCommand(strSql, con)
                        cmd.CommandTimeout = 60
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            ' A new table is created on each call, so the caller gets rows from
                            ' this query only.
                            dtData = New clsDtPosReceipts
                            da.Fill(dtData)
                        End Using
                    End Using
                    con.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosReceipts.GetDataTable: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

            Return dtData

        End Using

    End Function

    Friend Shared Function GetDataTableSort(strOrderBy As String) As clsDtPosReceipts

        ' The ORDER BY is always added. Nothing or an empty sort gives "ORDER BY (SELECT NULL)",
        ' which returns all rows in no set order.
        Using trace As New TraceObject

            Dim dtData As clsDtPosReceipts

            Try

                ' ValidatedOrderBy runs while the SQL is built, before the connection opens, so a
                ' rejected sort fails without a database round-trip, and the catch below then
                ' wraps it.
                Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts] ORDER BY " & ValidatedOrderBy(strOrderBy)
                Using con As New SqlClient.SqlConnection(g_strConnectionString)
                    con.Open()
                    Using cmd As New SqlClient.SqlCommand(strSql, con)
                        cmd.CommandTimeout = 60
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            dtData = New clsDtPosReceipts
                            da.Fill(dtData)
                        End Using
                    End Using
                    con.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosReceipts.GetDataTable: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

            Return dtData

        End Using

    End Function

    Friend Shared Function GetDataTable(ParamArray aspParams() As SqlParameter) As clsDtPosReceipts

        Using trace As New TraceObject

            Dim dtData As clsDtPosReceipts

            Try

                ' Build the where clause.
                Dim aslWhere As New List(Of String)
                Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"
                For Each parm As SqlParameter In aspParams
                    If Not parm.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parm.ParameterName)
                    aslWhere.Add("[" & parm.ParameterName.Trim("@"c) & "] = " & parm.ParameterName)
                Next
                If aslWhere.Count > 0 Then strSql &= " WHERE " & Join(aslWhere.ToArray, " AND ")

                Using con As New SqlClient.SqlConnection(g_strConnectionString)
                    con.Open()
                    Using cmd As New SqlClient.SqlCommand(strSql, con)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            dtData = New clsDtPosReceipts
                            ' Unlike GetDataRow, all matching rows are kept, and an empty table
                            ' rather than Nothing means no match.
                            da.Fill(dtData)
                        End Using
                    End Using
                    con.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosReceipts.GetDataTable: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

            Return dtData

        End Using

    End Function

    Friend Shared Function GetDataTableSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtPosReceipts

        ' Combines the parameter filter of GetDataTable with the validated sort of
        ' GetDataTableSort in one query.
        Using trace As New TraceObject

            Dim dtData As clsDtPosReceipts

            Try

                ' Build the where clause.
                Dim aslWhere As New List(Of String)
                Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"
                For Each parm As SqlParameter In aspParams
                    If Not parm.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parm.ParameterName)
                    aslWhere.Add("[" & parm.ParameterName.Trim("@"c) & "] = " & parm.ParameterName)
                Next
                If aslWhere.Count > 0 Then strSql &= " WHERE " & Join(aslWhere.ToArray, " AND ")
                ' The ORDER BY must follow the WHERE in SQL, so it is appended only after the
                ' filter has been joined in.
                strSql &= " ORDER BY " & ValidatedOrderBy(strOrderBy)

                Using con As New SqlClient.SqlConnection(g_strConnectionString)
                    con.Open()
                    Using cmd As New SqlClient.SqlCommand(strSql, con)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            dtData = New clsDtPosReceipts
                            da.Fill(dtData)
                        End Using
                    End Using
                    con.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosReceipts.GetDataTable: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

            Return dtData

        End Using

    End Function


    ''' <summary>
    ''' Filters like GetDataRowLike but keeps every matching row, so "%" as a string value matches
    ''' every row with a non-null value in that column.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ParamArray aspParams() As SqlParameter) As clsDtPosReceipts

        Using trace As New TraceObject

            Dim dtData As clsDtPosReceipts

            Try

                ' Build the where clause.
                Dim aslWhere As New List(Of String)
                Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"
                For Each parm As SqlParameter In aspParams
                    If Not parm.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parm.ParameterName)
                    ' The value's type at call time decides between LIKE and "=", so the same
                    ' parameter name can produce either operator depending on the value passed.
                    If TypeOf parm.Value Is String Then
                        aslWhere.Add("[" & parm.ParameterName.Trim("@"c) & "] LIKE " & parm.ParameterName)
                    Else
                        aslWhere.Add("[" & parm.ParameterName.Trim("@"c) & "] = " & parm.ParameterName)
                    End If
                Next
                If aslWhere.Count > 0 Then strSql &= " WHERE " & Join(aslWhere.ToArray, " AND ")

                Using con As New SqlClient.SqlConnection(g_strConnectionString)
                    con.Open()
                    Using cmd As New SqlClient.SqlCommand(strSql, con)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            dtData = New clsDtPosReceipts
                            da.Fill(dtData)
                        End Using
                    End Using
                    con.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosReceipts.GetDataTable: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

            Return dtData

        End Using

    End Function

    ''' <summary>
    ''' The LIKE and "=" filter of GetDataTableLike plus a validated ORDER BY, appended after the
    ''' WHERE clause.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtPosReceipts

        Using trace As New TraceObject

            Dim dtData As clsDtPosReceipts

            Try

                ' Build the where clause.
                Dim aslWhere As New List(Of String)
                Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"
                For Each parm As SqlParameter In aspParams
                    If Not parm.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parm.ParameterName)
                    If TypeOf parm.Value Is String Then
                        aslWhere.Add("[" & parm.ParameterName.Trim("@"c) & "] LIKE " & parm.ParameterName)
                    Else
                        aslWhere.Add("[" & parm.ParameterName.Trim("@"c) & "] = " & parm.ParameterName)
                    End If
                Next
                If aslWhere.Count > 0 Then strSql &= " WHERE " & Join(aslWhere.ToArray, " AND ")
                ' Nothing or an empty sort gives "(SELECT NULL)" here as well, so an ORDER BY is
                ' always present even when no particular order is asked for.
                strSql &= " ORDER BY " & ValidatedOrderBy(strOrderBy)

                Using con As New SqlClient.SqlConnection(g_strConnectionString)
                    con.Open()
                    Using cmd As New SqlClient.SqlCommand(strSql, con)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            dtData = New clsDtPosReceipts
                            da.Fill(dtData)
                        End Using
                    End Using
                    con.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosReceipts.GetDataTable: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

            Return dtData

        End Using

    End Function

    ''' <summary>
    ''' Returns every row with this exact ReceiptName, which may be zero, one or more rows.
    ''' </summary>
    Friend Shared Function GetDataTable(strReceiptName As String) As clsDtPosReceipts

        Using trace As New TraceObject

            Dim dtData As clsDtPosReceipts

            Try

                Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts] WHERE [ReceiptName] = @ReceiptName"
                Using con As New SqlClient.SqlConnection(g_strConnectionString)
                    con.Open()
                    Using cmd As New SqlClient.SqlCommand(strSql, con)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddWithValue("@ReceiptName", strReceiptName)
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            dtData = New clsDtPosReceipts
                            da.Fill(dtData)
                        End Using
                    End Using
                    con.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosReceipts.GetDataTable: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

            Return dtData

        End Using

    End Function

    ''' <summary>
    ''' A call with two String arguments resolves to this overload rather than the SqlParameter
    ''' ParamArray one, so the second string is taken as a ReceiptName.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, strReceiptName As String) As clsDtPosReceipts

        Using trace As New TraceObject

            Dim dtData As clsDtPosReceipts

            Try

                ' The fixed WHERE is followed by the validated sort. The name only ever travels as
                ' a parameter, never inside the SQL text.
                Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts] WHERE [ReceiptName] = @ReceiptName ORDER BY " & ValidatedOrderBy(strOrderBy)
                Using con As New SqlClient.SqlConnection(g_strConnectionString)
                    con.Open()
                    Using cmd As New SqlClient.SqlCommand(strSql, con)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddWithValue("@ReceiptName", strReceiptName)
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            dtData = New clsDtPosReceipts
                            da.Fill(dtData)
                        End Using
                    End Using
                    con.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosReceipts.GetDataTable: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

            Return dtData

        End Using

    End Function

    ' **************************************************************

    ' Read Methods - Returns clsDsPosReceipts
    ' **************************************************************
    Friend Shared Function GetDataSet() As clsDsPosReceipts

        ' Returns the whole table inside a new clsDsPosReceipts, with no filter and no sort.
        Using trace As New TraceObject

            Dim dsData As clsDsPosReceipts

            Try

                Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"
                Using con As New SqlClient.SqlConnection(g_strConnectionString)
                    con.Open()
                    Using cmd As New SqlClient.SqlCommand(strSql, con)
                        cmd.CommandTimeout = 60
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            dsData = New clsDsPosReceipts
                            ' Fill puts the rows into the DataSet table named "PosReceipts",
                            ' creating that table if the DataSet does not already hold one by that
                            ' name.
                            da.Fill(dsData, "PosReceipts")
                        End Using
                    End Using
                    con.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosReceipts.GetDataSet: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

            Return dsData

        End Using

    End Function

    Friend Shared Function GetDataSetSort(strOrderBy As String) As clsDsPosReceipts

        Using trace As New TraceObject

            Dim dsData As clsDsPosReceipts

            Try

                ' The same validated sort as GetDataTableSort, with the rows loaded into a DataSet
                ' rather than a lone table.
                Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts] ORDER BY " & ValidatedOrderBy(strOrderBy)
                Using con As New SqlClient.SqlConnection(g_strConnectionString)
                    con.Open()
                    Using cmd As New SqlClient.SqlCommand(strSql, con)
                        cmd.CommandTimeout = 60
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            dsData = New clsDsPosReceipts
                            da.Fill(dsData, "PosReceipts")
                        End Using
                    End Using
                    con.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosReceipts.GetDataSet: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

            Return dsData

        End Using

    End Function

    Friend Shared Function GetDataSet(ParamArray aspParams() As SqlParameter) As clsDsPosReceipts

        ' Combines the equality filter of GetDataTable with parameters and the DataSet result of
        ' GetDataSet.
        Using trace As New TraceObject

            Dim dsData As clsDsPosReceipts

            Try

                ' Build the where clause.
                Dim aslWhere As New List(Of String)
                Dim strSql As String = "SELECT [ReceiptName], [ReceiptSortOrder], [ReceiptXslt] FROM [PosReceipts]"
                For Each parm As SqlParameter In aspParams
                    If Not parm.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parm.ParameterName)
                    aslWhere.Add("[" & parm.ParameterName.Trim("@"c) & "] = " & parm.ParameterName)
                Next
                If aslWhere.Count > 0 Then strSql &= " WHERE " & Join(aslWhere.ToArray, " AND ")

                Using con As New SqlClient.SqlConnection(g_strConnectionString)
                    con.Open()
                    Using cmd As New SqlClient.SqlCommand(strSql, con)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlClient.SqlDataAdapter(cmd)
                            dsData = New clsDsPosReceipts
                            ' The table name is given explicitly, so the filtered rows land in the
                            ' same DataSet table as those of GetDataSet and GetDataSetSort.
                            da.Fill(dsData, "PosReceipts")
                        End Using
                    End Using
                    con.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                trace.Exception(ex)
                Throw
            Catch ex As Exception
                trace.Exception(ex)
                Throw New ApplicationException("clsDbPosReceipts.GetDataSet: Error retrieving data from table ""PosReceipts"": " & ex.Message, ex)
            End Try

            ' The filled DataSet is returned even when no row matched, in which case its
            ' PosReceipts table is empty.
            Return dsData

        End Using

    End Function

End Class

' Reads rows of the PosOnSpecial table from SQL Server through ADO.NET and returns them as a
' single typed row, a typed table or a typed dataset. Every method selects the same seven columns.
' Each one opens its own connection from g_strConnectionString, fills through a SqlDataAdapter
' with a 60-second command timeout, and closes the connection before returning. Filter variants
' turn each SqlParameter's name into a column name and join the tests with AND, and the Like
' variants use LIKE for string values. Sort variants pass the caller's ORDER BY text through
' ValidateOrderByClause before pasting it into the SQL. Failures are handed to a TraceObject and
' rethrown: thread aborts unchanged, everything else wrapped in an ApplicationException.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosOnSpecial

    ''' <summary>
    ''' Accepts an ORDER BY list only if each comma-separated item is one of the seven selected
    ''' column names, optionally in square brackets and optionally followed by ASC or DESC, compared
    ''' case-insensitively. For example "DateStart DESC, [ID]" passes. "Price DESC", an empty
    ''' string, or a trailing comma (which leaves an empty item after Split) all throw. The check is
    ''' what lets the sort methods concatenate the text into SQL, since an ORDER BY column cannot be
    ''' sent as a SqlParameter.
    ''' </summary>
    Private Shared Sub ValidateOrderByClause(ByVal strOrderBy As String)
        ' Nothing is rejected explicitly because calling Split on it would otherwise fail with a
        ' NullReferenceException and no useful message.
        If strOrderBy Is Nothing Then Throw New ApplicationException("Invalid ORDER BY clause.")
        For Each strItem In strOrderBy.Split(","c)
            ' The ^ and $ anchors make the whole item match, so a second column without a comma or
            ' any other SQL after a valid name fails; only whitespace may surround the name and
            ' direction.
            If Not Regex.IsMatch(strItem, "^\s*\[?(ID|ProductCode|DateStart|DateEnd|PriceIncTax|Enabled|IsDeleted)\]?(\s+(ASC|DESC))?\s*$", RegexOptions.IgnoreCase) Then
                Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
            End If
        Next
    End Sub

    Friend Shared Function GetDataRow(ParamArray aspParams() As SqlParameter) As clsDrPosOnSpecial

        ' The TraceObject spans the whole call, so it is disposed on every exit path, and both
        ' Catch blocks hand it the exception before anything leaves the method.
        Using tObj As New modPerformance.TraceObject
            Dim drThis As clsDrPosOnSpecial = Nothing
            Try
                Dim strSql As String
                Dim lstFilters As New List(Of String)
                strSql = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"
                For Each dbParam As SqlParameter In aspParams
                    ' This check runs before any connection is opened. Because it sits inside the
                    ' Try, callers receive this ApplicationException wrapped by the general Catch
                    ' below.
                    If dbParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & dbParam.ParameterName)
                    ' Trim removes '@' characters from both ends of the name. The remainder is
                    ' placed between brackets as the column, while the value itself travels only
                    ' as the bound parameter.
                    lstFilters.Add("[" & dbParam.ParameterName.Trim("@"c) & "] = " & dbParam.ParameterName)
                Next
                ' Joining with " AND " means every filter must hold: parameters @ID and @Enabled
                ' give "WHERE [ID] = @ID AND [Enabled] = @Enabled".
                If lstFilters.Count > 0 Then strSql &= " WHERE " & Join(lstFilters.ToArray, " AND ")
                ' Each call opens and disposes its own connection, so no connection is shared
                ' between calls.
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        ' CommandTimeout is in seconds, so queries may run up to a minute, twice
                        ' the SqlCommand default of 30.
                        cmd.CommandTimeout = 60
                        ' The same parameter objects whose names built the WHERE clause supply the
                        ' values, so every placeholder in the SQL has a matching bound parameter.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            Using dt As New clsDtPosOnSpecial
                                da.Fill(dt)
                                If dt.Rows.Count > 0 Then
                                    ' Only the first row is kept and any further matches are
                                    ' dropped. The cast relies on clsDtPosOnSpecial producing rows
                                    ' of type clsDrPosOnSpecial; if it does not, the
                                    ' InvalidCastException is wrapped by the Catch below.
                                    drThis = DirectCast(dt.Rows(0), clsDrPosOnSpecial)
                                End If
                            End Using
                        End Using
                    End Using
                    ' The explicit Close runs only on success; when an exception is thrown,
                    ' disposal by the enclosing Using closes the connection instead.
                    cn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                ' ThreadAbortException is caught separately so it is logged and rethrown as is
                ' rather than wrapped; the runtime would re-raise it at the end of any Catch
                ' anyway.
                tObj.Exception(exThread)
                Throw
            Catch ex As Exception
                tObj.Exception(ex)
                ' Any other failure, including the validation exceptions thrown inside the Try,
                ' surfaces as an ApplicationException that copies the original message and keeps
                ' the original as InnerException.
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataRow: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)
            End Try
            ' Nothing here means no row matched. A failure never reaches this line, because both
            ' Catch blocks throw.
            Return drThis
        End Using
    End Function

    ''' <summary>
    ''' Works like GetDataRow with parameters, except that a parameter whose Value is a String is
    ''' compared with LIKE. The caller therefore supplies any wildcards, e.g. "AB%" for codes
    ''' starting with AB. Values of other types, including Nothing or DBNull, stay equality tests.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ParamArray aspParams() As SqlParameter) As clsDrPosOnSpecial

        Using tObj As New modPerformance.TraceObject
            Dim drThis As clsDrPosOnSpecial = Nothing
            Try
                Dim strSql As String
                Dim lstFilters As New List(Of String)
                strSql = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"
                For Each dbParam As SqlParameter In aspParams
                    If dbParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & dbParam.ParameterName)
                    ' The test looks at the runtime type of Value, not the parameter's SqlDbType,
                    ' so a string-typed parameter whose value is still unset yields "=" rather
                    ' than LIKE.
                    If TypeOf dbParam.Value Is String Then
                        lstFilters.Add("[" & dbParam.ParameterName.Trim("@"c) & "] LIKE " & dbParam.ParameterName)
                    Else
                        lstFilters.Add("[" & dbParam.ParameterName.Trim("@"c) & "] = " & dbParam.ParameterName)
                    End If

                Next
                ' With "@ProductCode" set to "AB%" and "@Enabled" set to True, this produces
                ' "WHERE [ProductCode] LIKE @ProductCode AND [Enabled] = @Enabled".
                If lstFilters.Count > 0 Then strSql &= " WHERE " & Join(lstFilters.ToArray, " AND ")
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            Using dt As New clsDtPosOnSpecial
                                da.Fill(dt)
                                If dt.Rows.Count > 0 Then
                                    drThis = DirectCast(dt.Rows(0), clsDrPosOnSpecial)
                                End If
                            End Using
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                tObj.Exception(exThread)
                Throw
            Catch ex As Exception
                tObj.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataRow: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)
            End Try
            Return drThis
        End Using
    End Function

    Friend Shared Function GetDataRow(ByVal intID As Integer) As clsDrPosOnSpecial

        Using tObj As New modPerformance.TraceObject
            Dim drThis As clsDrPosOnSpecial = Nothing
            Try
                Dim strSql As String = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial] WHERE [ID] = @ID"
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the Integer argument, so @ID is
                        ' sent as an int.
                        cmd.Parameters.AddWithValue("@ID", intID)
                        Using da As New SqlDataAdapter(cmd)
                            Using dt As New clsDtPosOnSpecial
                                da.Fill(dt)
                                If dt.Rows.Count > 0 Then
                                    drThis = DirectCast(dt.Rows(0), clsDrPosOnSpecial)
                                End If
                            End Using
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                tObj.Exception(exThread)
                Throw
            Catch ex As Exception
                tObj.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataRow: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)
            End Try
            Return drThis
        End Using
    End Function

    ''' <summary>
    ''' Loads every row of the table, unfiltered and unsorted, into a new typed table. An empty
    ''' table yields an empty clsDtPosOnSpecial, not Nothing.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtPosOnSpecial

        Using tObj As New modPerformance.TraceObject
            ' dtThis is assigned only inside the Try. Every path that skips the assignment throws,
            ' so the Return below always sees a filled table.
            Dim dtThis As clsDtPosOnSpecial
            Try
                Dim strSql As String = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        Using da As New SqlDataAdapter(cmd)
                            dtThis = New clsDtPosOnSpecial
                            ' The connection is already open, so Fill uses it and leaves it open;
                            ' closing is left to the code after the adapter.
                            da.Fill(dtThis)
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                tObj.Exception(exThread)
                Throw
            Catch ex As Exception
                tObj.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataTable: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)
            End Try
            Return dtThis
        End Using
    End Function

    ''' <summary>
    ''' Returns all rows ordered by strOrderBy, for example "ProductCode, DateStart DESC". The
    ''' column list must pass ValidateOrderByClause.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtPosOnSpecial

        Using tObj As New modPerformance.TraceObject
            Dim dtThis As clsDtPosOnSpecial
            Try
                ' Validation runs before the SQL string is built, so rejected text never reaches a
                ' SqlCommand; the resulting exception is wrapped by the Catch below.
                ValidateOrderByClause(strOrderBy)
                Dim strSql As String = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial] ORDER BY " & strOrderBy
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        Using da As New SqlDataAdapter(cmd)
                            dtThis = New clsDtPosOnSpecial
                            da.Fill(dtThis)
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                tObj.Exception(exThread)
                Throw
            Catch ex As Exception
                tObj.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataTable: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)
            End Try
            Return dtThis
        End Using
    End Function

    ''' <summary>
    ''' Returns every row matching all parameters as equality tests, the table counterpart of
    ''' GetDataRow with parameters. No parameters means the whole table, and no match gives an empty
    ''' table.
    ''' </summary>
    Friend Shared Function GetDataTable(ParamArray aspParams() As SqlParameter) As clsDtPosOnSpecial

        Using tObj As New modPerformance.TraceObject
            Dim dtThis As clsDtPosOnSpecial
            Try
                Dim strSql As String
                Dim lstFilters As New List(Of String)
                strSql = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"
                For Each dbParam As SqlParameter In aspParams
                    If dbParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & dbParam.ParameterName)
                    lstFilters.Add("[" & dbParam.ParameterName.Trim("@"c) & "] = " & dbParam.ParameterName)
                Next
                If lstFilters.Count > 0 Then strSql &= " WHERE " & Join(lstFilters.ToArray, " AND ")
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            dtThis = New clsDtPosOnSpecial
                            da.Fill(dtThis)
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                tObj.Exception(exThread)
                Throw
            Catch ex As Exception
                tObj.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataTable: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)
            End Try
            Return dtThis
        End Using
    End Function

    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtPosOnSpecial

        Using tObj As New modPerformance.TraceObject
            Dim dtThis As clsDtPosOnSpecial
            Try
                Dim strSql As String
                Dim lstFilters As New List(Of String)
                strSql = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"
                For Each dbParam As SqlParameter In aspParams
                    If dbParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & dbParam.ParameterName)
                    lstFilters.Add("[" & dbParam.ParameterName.Trim("@"c) & "] = " & dbParam.ParameterName)
                Next
                If lstFilters.Count > 0 Then strSql &= " WHERE " & Join(lstFilters.ToArray, " AND ")
                ' Validation follows filter building, so a parameter name without '@' is reported
                ' before a bad order clause. In either case nothing is sent to the server.
                ValidateOrderByClause(strOrderBy)
                ' ORDER BY must follow WHERE in T-SQL, which is why it is appended only after the
                ' filters are in place.
                strSql &= " ORDER BY " & strOrderBy
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            dtThis = New clsDtPosOnSpecial
                            da.Fill(dtThis)
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                tObj.Exception(exThread)
                Throw
            Catch ex As Exception
                tObj.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataTable: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)
            End Try
            Return dtThis
        End Using
    End Function

    ''' <summary>
    ''' Table form of GetDataRowLike: returns all rows matching every filter, using LIKE for string
    ''' values and equality for all others.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ParamArray aspParams() As SqlParameter) As clsDtPosOnSpecial

        Using tObj As New modPerformance.TraceObject
            Dim dtThis As clsDtPosOnSpecial
            Try
                Dim strSql As String
                Dim lstFilters As New List(Of String)
                strSql = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"
                For Each dbParam As SqlParameter In aspParams
                    If dbParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & dbParam.ParameterName)
                    ' As in GetDataRowLike, the choice depends only on the runtime type of Value,
                    ' so the same column can be filtered by LIKE in one call and by "=" in
                    ' another.
                    If TypeOf dbParam.Value Is String Then
                        lstFilters.Add("[" & dbParam.ParameterName.Trim("@"c) & "] LIKE " & dbParam.ParameterName)
                    Else
                        lstFilters.Add("[" & dbParam.ParameterName.Trim("@"c) & "] = " & dbParam.ParameterName)
                    End If
                Next
                If lstFilters.Count > 0 Then strSql &= " WHERE " & Join(lstFilters.ToArray, " AND ")
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            dtThis = New clsDtPosOnSpecial
                            da.Fill(dtThis)
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                tObj.Exception(exThread)
                Throw
            Catch ex As Exception
                tObj.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataTable: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)
            End Try
            Return dtThis
        End Using
    End Function

    ''' <summary>
    ''' Applies the same LIKE-or-equality filters as GetDataTableLike, followed by an ORDER BY that
    ''' has passed ValidateOrderByClause.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtPosOnSpecial

        Using tObj As New modPerformance.TraceObject
            Dim dtThis As clsDtPosOnSpecial
            Try
                Dim strSql As String
                Dim lstFilters As New List(Of String)
                strSql = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"
                For Each dbParam As SqlParameter In aspParams
                    If dbParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & dbParam.ParameterName)
                    If TypeOf dbParam.Value Is String Then
                        lstFilters.Add("[" & dbParam.ParameterName.Trim("@"c) & "] LIKE " & dbParam.ParameterName)
                    Else
                        lstFilters.Add("[" & dbParam.ParameterName.Trim("@"c) & "] = " & dbParam.ParameterName)
                    End If
                Next
                If lstFilters.Count > 0 Then strSql &= " WHERE " & Join(lstFilters.ToArray, " AND ")
                ' Like the equality variant, order validation comes after the filters are built,
                ' so a bad parameter name is reported first.
                ValidateOrderByClause(strOrderBy)
                strSql &= " ORDER BY " & strOrderBy
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            dtThis = New clsDtPosOnSpecial
                            da.Fill(dtThis)
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                tObj.Exception(exThread)
                Throw
            Catch ex As Exception
                tObj.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataTable: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)
            End Try
            Return dtThis
        End Using
    End Function

    ''' <summary>
    ''' Returns a table of the rows whose ID equals intID, empty when there is none, for callers
    ''' that want a table rather than a single row.
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal intID As Integer) As clsDtPosOnSpecial

        Using tObj As New modPerformance.TraceObject
            Dim dtThis As clsDtPosOnSpecial
            Try
                Dim strSql As String = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial] WHERE [ID] = @ID"
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddWithValue("@ID", intID)
                        Using da As New SqlDataAdapter(cmd)
                            dtThis = New clsDtPosOnSpecial
                            da.Fill(dtThis)
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                tObj.Exception(exThread)
                Throw
            Catch ex As Exception
                tObj.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataTable: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)
            End Try
            Return dtThis
        End Using
    End Function

    ''' <summary>
    ''' Same ID lookup with an ORDER BY appended after the WHERE. The sort text is validated before
    ''' the SQL is assembled.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal intID As Integer) As clsDtPosOnSpecial

        Using tObj As New modPerformance.TraceObject
            Dim dtThis As clsDtPosOnSpecial
            Try
                ValidateOrderByClause(strOrderBy)
                Dim strSql As String = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial] WHERE [ID] = @ID ORDER BY " & strOrderBy
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddWithValue("@ID", intID)
                        Using da As New SqlDataAdapter(cmd)
                            dtThis = New clsDtPosOnSpecial
                            da.Fill(dtThis)
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                tObj.Exception(exThread)
                Throw
            Catch ex As Exception
                tObj.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataTable: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)
            End Try
            Return dtThis
        End Using
    End Function

    ''' <summary>
    ''' Fills a new typed dataset with all rows. Passing "PosOnSpecial" as the source table name
    ''' maps the results onto the dataset's table of that name. Under the adapter's default
    ''' missing-schema handling, a table of that name is added if the dataset does not already have
    ''' one.
    ''' </summary>
    Friend Shared Function GetDataSet() As clsDsPosOnSpecial

        Using tObj As New modPerformance.TraceObject
            Dim dsThis As clsDsPosOnSpecial
            Try
                Dim strSql As String = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial]"
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        Using da As New SqlDataAdapter(cmd)
                            dsThis = New clsDsPosOnSpecial
                            ' Without the table name, Fill would map results to a table called
                            ' "Table", which would not match the dataset's PosOnSpecial table.
                            da.Fill(dsThis, "PosOnSpecial")
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                tObj.Exception(exThread)
                Throw
            Catch ex As Exception
                tObj.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataSet: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)
            End Try
            Return dsThis
        End Using
    End Function

    ''' <summary>
    ''' Dataset form of GetDataTableSort: all rows, ordered by the validated strOrderBy, placed in
    ''' the dataset's PosOnSpecial table.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsPosOnSpecial

        Using tObj As New modPerformance.TraceObject
            Dim dsThis As clsDsPosOnSpecial
            Try
                ' Checked before the SQL is concatenated. A rejected clause surfaces as the
                ' wrapped GetDataSet ApplicationException below, and no dataset is created.
                ValidateOrderByClause(strOrderBy)
                Dim strSql As String = "SELECT [ID], [ProductCode], [DateStart], [DateEnd], [PriceIncTax], [Enabled], [IsDeleted] FROM [PosOnSpecial] ORDER BY " & strOrderBy
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        Using da As New SqlDataAdapter(cmd)
                            dsThis = New clsDsPosOnSpecial
                            da.Fill(dsThis, "PosOnSpecial")
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                tObj.Exception(exThread)
                Throw
            Catch ex As Exception
                tObj.Exception(ex)
                Throw New ApplicationException("clsDbPosOnSpecial.GetDataSet: Error retrieving data from table ""PosOnSpecial"": " & ex.Message, ex)
            End Try
            Return dsThis
        End Using
    End Function

End Class

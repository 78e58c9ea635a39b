' Reads rows of the PosPrinterCategories table through shared query helpers. Each helper opens its
' own SqlConnection from g_strConnectionString, runs one SELECT of the three columns and closes
' the connection again, so no connection or transaction is shared between calls. Every method
' first builds its SQL text and binds any parameters. It then fills a new
' clsDtPosPrinterCategories (or clsDsPosPrinterCategories) with a SqlDataAdapter and returns the
' first row, the whole table or the data set. Filters come from the fixed key column, from
' SqlParameter names mapped to columns, or from those names with LIKE for string values; the Sort
' variants also append an ORDER BY. Each call runs inside a modPerformance.TraceObject, which is
' told of any failure before it is rethrown.
Imports System.Data.SqlClient
Imports GalneVan.clsDbPosPrinterCategories

Partial Public NotInheritable Class clsDbPosPrinterCategories
    ''' <summary>
    ''' Fills and returns a clsDrPosPrinterCategories object with data from table PosPrinterCategories.
    ''' </summary>
    ''' <returns>clsDrPosPrinterCategories</returns>
    Friend Shared Function GetDataRow() As clsDrPosPrinterCategories
        ' The TraceObject is disposed only after the Return below, so its lifetime spans the whole
        ' call, including connection and query time.
        Using objMethodBenchmark As New modPerformance.TraceObject()
            ' Stays Nothing when the query returns no rows, so callers must test for Nothing
            ' rather than expect an empty row.
            Dim objDrReturn As clsDrPosPrinterCategories = Nothing

            Try
                ' With no WHERE and no ORDER BY the whole table is read, and which row counts as
                ' first is whatever order the server returns, not a fixed one.
                Dim strSql As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"

                ' A new connection per call. The Using disposes it even when Fill throws and the
                ' Close further down is skipped.
                Using Cnct As New SqlConnection(g_strConnectionString)
                    Cnct.Open()

                    Using Cmd As New SqlCommand(strSql, Cnct)
                        ' The limit is sixty seconds, twice the SqlCommand default of 30. When it
                        ' runs out, the timeout error is wrapped by the general Catch like any
                        ' other failure.
                        Cmd.CommandTimeout = 60

                        Using Sda As New SqlDataAdapter(Cmd)
                            Using Dt As New clsDtPosPrinterCategories
                                ' The connection is already open, so Fill runs on it and leaves it
                                ' open for the Using to close. All matching rows are loaded even
                                ' though only one is kept.
                                Sda.Fill(Dt)

                                If Dt.Rows.Count > 0 Then
                                    ' Only index 0 is kept and any further rows are discarded with
                                    ' the table.
                                    objDrReturn = Dt.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    ' Closes on the success path. On the error path the End Using disposes the
                    ' connection, which closes it as well.
                    Cnct.Close()
                End Using
            Catch tex As System.Threading.ThreadAbortException
                ' This clause comes before the general Exception clause, so a thread abort is
                ' reported and rethrown unchanged instead of being wrapped.
                objMethodBenchmark.Exception(tex)
                Throw
            Catch ex As Exception
                objMethodBenchmark.Exception(ex)
                ' The new message puts the method label and table name before the original
                ' message. The original exception is kept as InnerException, so callers that catch
                ' ApplicationException can still reach the SQL error.
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataRow: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            ' Reached only on success, because every failure leaves through one of the Throw
            ' statements above.
            Return objDrReturn
        End Using
    End Function

    ''' <summary>
    ''' Fills and returns a clsDrPosPrinterCategories object with data from table PosPrinterCategories.
    ''' </summary>
    ''' <param name="aspParams">SQL parameters for where clause.</param>
    ''' <returns>clsDrPosPrinterCategories</returns>
    Friend Shared Function GetDataRow( _
        ByVal ParamArray aspParams() As SqlParameter _
        ) As clsDrPosPrinterCategories
        Using objMethodBenchmark As New modPerformance.TraceObject()
            Dim objDrReturn As clsDrPosPrinterCategories = Nothing

            Try
                ' Holds one condition per parameter. The conditions are joined with AND, so a row
                ' must satisfy every parameter to be returned.
                Dim sbSql As New List(Of String)
                Dim strSql As String

                strSql = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"

                ' An empty ParamArray skips this loop and adds no WHERE clause, so the call then
                ' behaves like the parameterless GetDataRow.
                For Each p As SqlParameter In aspParams
                    ' The parameter name doubles as the column name, so the "@" prefix is
                    ' required. This exception is raised inside the Try, so the general Catch
                    ' wraps it again and its text ends up after the "Error retrieving data"
                    ' message.
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If

                    ' Trim("@"c) removes "@" from both ends to get the column name. For example,
                    ' "@PosPrinterID" yields "[PosPrinterID] = @PosPrinterID". Adding a second
                    ' parameter "@CategoryID" makes the clause "[PosPrinterID] = @PosPrinterID AND
                    ' [CategoryID] = @CategoryID".
                    sbSql.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                Next p

                If sbSql.Count > 0 Then
                    ' Join is the Visual Basic string function, so a single condition gets no "
                    ' AND " at all.
                    strSql &= " WHERE " & Join(sbSql.ToArray, " AND ")
                End If

                Using Cnct As New SqlConnection(g_strConnectionString)
                    Cnct.Open()

                    Using Cmd As New SqlCommand(strSql, Cnct)
                        Cmd.CommandTimeout = 60
                        ' The caller's own SqlParameter objects are bound, so each placeholder
                        ' written above finds its value by the same name. A name that is not a
                        ' column of the table makes the server reject the query.
                        Cmd.Parameters.AddRange(aspParams)

                        Using Sda As New SqlDataAdapter(Cmd)
                            Using Dt As New clsDtPosPrinterCategories
                                Sda.Fill(Dt)

                                If Dt.Rows.Count > 0 Then
                                    ' The query has no ORDER BY, so when the filter matches
                                    ' several rows, which one is returned is not fixed.
                                    objDrReturn = Dt.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    Cnct.Close()
                End Using
            Catch tex As System.Threading.ThreadAbortException
                objMethodBenchmark.Exception(tex)
                Throw
            Catch ex As Exception
                objMethodBenchmark.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataRow: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            Return objDrReturn
        End Using
    End Function

    ''' <summary>
    ''' Fills and returns a clsDrPosPrinterCategories object with data from table PosPrinterCategories.
    ''' </summary>
    ''' <param name="aspParams">SQL parameters for where clause. Uses a "LIKE" comparison for [String] parameters.</param>
    ''' <returns>clsDrPosPrinterCategories</returns>
    Friend Shared Function GetDataRowLike( _
        ByVal ParamArray aspParams() As SqlParameter _
        ) As clsDrPosPrinterCategories
        Using objMethodBenchmark As New modPerformance.TraceObject()
            Dim objDrReturn As clsDrPosPrinterCategories = Nothing

            Try
                ' Collects one condition per parameter, either LIKE or "=", all joined with AND
                ' below.
                Dim sbSql As New List(Of String)
                Dim strSql As String

                strSql = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"

                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If

                    ' The operator is chosen from the runtime type of Value: a String gets LIKE,
                    ' and anything else, including Nothing or DBNull, gets "=". For example,
                    ' "@CategoryID" holding the string "12%" produces "[CategoryID] LIKE
                    ' @CategoryID", while the same name holding a number produces "[CategoryID] =
                    ' @CategoryID".
                    If TypeOf p.Value Is [String] Then
                        ' No wildcards are added here. Any % or _ must already be in the string
                        ' value, and a string without them matches much as equality would.
                        sbSql.Add("[" & p.ParameterName.Trim("@"c) & "] LIKE " & p.ParameterName)
                    Else
                        ' When the value is DBNull this compares with NULL, which matches no rows
                        ' under SQL Server's default ANSI_NULLS setting.
                        sbSql.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                    End If
                Next p

                If sbSql.Count > 0 Then
                    strSql &= " WHERE " & Join(sbSql.ToArray, " AND ")
                End If

                Using Cnct As New SqlConnection(g_strConnectionString)
                    Cnct.Open()

                    Using Cmd As New SqlCommand(strSql, Cnct)
                        Cmd.CommandTimeout = 60
                        ' Binds the same parameter objects whose names were written into the text
                        ' above.
                        Cmd.Parameters.AddRange(aspParams)

                        Using Sda As New SqlDataAdapter(Cmd)
                            Using Dt As New clsDtPosPrinterCategories
                                Sda.Fill(Dt)

                                If Dt.Rows.Count > 0 Then
                                    ' A LIKE pattern can easily match several rows, and only the
                                    ' first one returned by the server is kept.
                                    objDrReturn = Dt.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    Cnct.Close()
                End Using
            Catch tex As System.Threading.ThreadAbortException
                objMethodBenchmark.Exception(tex)
                Throw
            Catch ex As Exception
                objMethodBenchmark.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataRow: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            Return objDrReturn
        End Using
    End Function

    ''' <summary>
    ''' Fills and returns a clsDrPosPrinterCategories object with data from table PosPrinterCategories.
    ''' </summary>
    ''' <param name="guidPosPrinterCategoryID">Parameter definition: uniqueidentifier</param>
    ''' <returns>clsDrPosPrinterCategories</returns>
    Friend Shared Function GetDataRow( _
        ByVal guidPosPrinterCategoryID As Guid _
        ) As clsDrPosPrinterCategories
        Using objMethodBenchmark As New modPerformance.TraceObject()
            Dim objDrReturn As clsDrPosPrinterCategories = Nothing

            Try
                ' The key column is fixed in the text, so exactly one placeholder is ever bound
                ' and no caller-supplied name reaches the SQL.
                Dim strSql As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories] WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID"

                Using Cnct As New SqlConnection(g_strConnectionString)
                    Cnct.Open()

                    Using Cmd As New SqlCommand(strSql, Cnct)
                        Cmd.CommandTimeout = 60
                        ' AddWithValue infers the uniqueidentifier type from the Guid. Guid is a
                        ' structure and cannot be Nothing, so a value is always sent.
                        Cmd.Parameters.AddWithValue("@PosPrinterCategoryID", guidPosPrinterCategoryID)

                        Using Sda As New SqlDataAdapter(Cmd)
                            Using Dt As New clsDtPosPrinterCategories
                                Sda.Fill(Dt)

                                If Dt.Rows.Count > 0 Then
                                    ' If no row has this ID the method returns Nothing. If several
                                    ' rows have it, only the first is kept.
                                    objDrReturn = Dt.Rows(0)
                                End If
                            End Using
                        End Using
                    End Using

                    Cnct.Close()
                End Using
            Catch tex As System.Threading.ThreadAbortException
                objMethodBenchmark.Exception(tex)
                Throw
            Catch ex As Exception
                objMethodBenchmark.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataRow: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            Return objDrReturn
        End Using
    End Function

    ''' <summary>
    ''' Fills and returns a clsDtPosPrinterCategories object with data from table PosPrinterCategories.
    ''' </summary>
    ''' <returns>clsDtPosPrinterCategories</returns>
    Friend Shared Function GetDataTable() As clsDtPosPrinterCategories
        Using objMethodBenchmark As New modPerformance.TraceObject()
            ' Assigned only inside the Using. Every failure path throws, so the Return never sees
            ' this variable unassigned.
            Dim objDt As clsDtPosPrinterCategories

            Try
                Dim strSql As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"

                Using Cnct As New SqlConnection(g_strConnectionString)
                    Cnct.Open()

                    Using Cmd As New SqlCommand(strSql, Cnct)
                        Cmd.CommandTimeout = 60

                        Using Sda As New SqlDataAdapter(Cmd)
                            ' Each call builds a new typed table that belongs to the caller; no
                            ' instance is cached or shared between calls.
                            objDt = New clsDtPosPrinterCategories
                            ' With no rows in the table, an empty clsDtPosPrinterCategories is
                            ' returned rather than Nothing.
                            Sda.Fill(objDt)
                        End Using
                    End Using

                    Cnct.Close()
                End Using
            Catch tex As System.Threading.ThreadAbortException
                objMethodBenchmark.Exception(tex)
                Throw
            Catch ex As Exception
                objMethodBenchmark.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataTable: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            ' Holds every row of PosPrinterCategories in whatever order the server sent them.
            Return objDt
        End Using
    End Function

    ''' <summary>
    ''' Fills and returns a clsDtPosPrinterCategories object with data from table PosPrinterCategories.
    ''' </summary>
    ''' <param name="strOrderBy">ORDER BY clause to be appended to the query.</param>
    ''' <returns>clsDtPosPrinterCategories</returns>
    Friend Shared Function GetDataTableSort( _
        ByVal strOrderBy As String _
        ) As clsDtPosPrinterCategories
        Using objMethodBenchmark As New modPerformance.TraceObject()
            Dim objDt As clsDtPosPrinterCategories

            Try
                ' strOrderBy becomes part of the SQL text as written. It must be a list
                ' of valid columns, such as "[CategoryID] DESC", or the command fails and the
                ' error is wrapped below.
                Dim strSql As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Same per-call connection pattern as the other helpers; the sort applies only to
                ' this one query.
                Using Cnct As New SqlConnection(g_strConnectionString)
                    Cnct.Open()

                    Using Cmd As New SqlCommand(strSql, Cnct)
                        Cmd.CommandTimeout = 60

                        Using Sda As New SqlDataAdapter(Cmd)
                            objDt = New clsDtPosPrinterCategories
                            ' Fill adds rows in the order the reader returns them, so Rows keeps
                            ' the order that strOrderBy requested.
                            Sda.Fill(objDt)
                        End Using
                    End Using

                    Cnct.Close()
                End Using
            Catch tex As System.Threading.ThreadAbortException
                objMethodBenchmark.Exception(tex)
                Throw
            Catch ex As Exception
                objMethodBenchmark.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataTable: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            Return objDt
        End Using
    End Function

    ''' <summary>
    ''' Fills and returns a clsDtPosPrinterCategories object with data from table PosPrinterCategories.
    ''' </summary>
    ''' <param name="aspParams">SQL parameters for where clause.</param>
    ''' <returns>clsDtPosPrinterCategories</returns>
    Friend Shared Function GetDataTable( _
        ByVal ParamArray aspParams() As SqlParameter _
        ) As clsDtPosPrinterCategories
        Using objMethodBenchmark As New modPerformance.TraceObject()
            Dim objDt As clsDtPosPrinterCategories

            Try
                Dim sbSql As New List(Of String)
                Dim strSql As String

                strSql = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"

                ' Uses the same mapping as GetDataRow(ParamArray): each name without its "@"
                ' becomes an equality test. Passing no parameters therefore returns the whole
                ' table.
                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If

                    ' For example, "@CategoryID" alone yields "WHERE [CategoryID] = @CategoryID"
                    ' and returns every row for that category.
                    sbSql.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                Next p

                If sbSql.Count > 0 Then
                    strSql &= " WHERE " & Join(sbSql.ToArray, " AND ")
                End If

                Using Cnct As New SqlConnection(g_strConnectionString)
                    Cnct.Open()

                    Using Cmd As New SqlCommand(strSql, Cnct)
                        Cmd.CommandTimeout = 60
                        Cmd.Parameters.AddRange(aspParams)

                        Using Sda As New SqlDataAdapter(Cmd)
                            objDt = New clsDtPosPrinterCategories
                            ' Every row that meets all the conditions is loaded, and zero matches
                            ' leaves the table empty rather than Nothing.
                            Sda.Fill(objDt)
                        End Using
                    End Using

                    Cnct.Close()
                End Using
            Catch tex As System.Threading.ThreadAbortException
                objMethodBenchmark.Exception(tex)
                Throw
            Catch ex As Exception
                objMethodBenchmark.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataTable: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            Return objDt
        End Using
    End Function

    ''' <summary>
    ''' Fills and returns a clsDtPosPrinterCategories object with data from table PosPrinterCategories.
    ''' </summary>
    ''' <param name="strOrderBy">ORDER BY clause to be appended to the query.</param>
    ''' <param name="aspParams">SQL parameters for where clause.</param>
    ''' <returns>clsDtPosPrinterCategories</returns>
    Friend Shared Function GetDataTableSort( _
        ByVal strOrderBy As String, _
        ByVal ParamArray aspParams() As SqlParameter _
        ) As clsDtPosPrinterCategories
        Using objMethodBenchmark As New modPerformance.TraceObject()
            Dim objDt As clsDtPosPrinterCategories

            Try
                Dim sbSql As New List(Of String)
                Dim strSql As String

                strSql = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"

                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If

                    ' Builds the filter first, because the ORDER BY text can only follow a
                    ' complete WHERE clause.
                    sbSql.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                Next p

                If sbSql.Count > 0 Then
                    strSql &= " WHERE " & Join(sbSql.ToArray, " AND ")
                End If

                ' strOrderBy is spliced in as text, not bound. When it is Nothing or empty,
                ' "(SELECT NULL)" gives ORDER BY a constant expression, so the SQL stays valid but
                ' imposes no order. A string of only spaces is not empty and leaves a bare ORDER
                ' BY, which the server rejects. Example: "[CategoryID] DESC" with "@PosPrinterID"
                ' gives "... WHERE [PosPrinterID] = @PosPrinterID ORDER BY [CategoryID] DESC".
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using Cnct As New SqlConnection(g_strConnectionString)
                    Cnct.Open()

                    Using Cmd As New SqlCommand(strSql, Cnct)
                        Cmd.CommandTimeout = 60
                        ' Only the filter parameters are bound here; the sort text needs none.
                        Cmd.Parameters.AddRange(aspParams)

                        Using Sda As New SqlDataAdapter(Cmd)
                            objDt = New clsDtPosPrinterCategories
                            Sda.Fill(objDt)
                        End Using
                    End Using

                    Cnct.Close()
                End Using
            Catch tex As System.Threading.ThreadAbortException
                objMethodBenchmark.Exception(tex)
                Throw
            Catch ex As Exception
                objMethodBenchmark.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataTable: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            Return objDt
        End Using
    End Function

    ''' <summary>
    ''' Fills and returns a clsDtPosPrinterCategories object with data from table PosPrinterCategories.
    ''' Note that only String fields will be compared as "LIKE". All other fields
    ''' will be treated as exact matches.
    ''' </summary>
    ''' <param name="aspParams">SQL parameters for where clause.</param>
    ''' <returns>clsDtPosPrinterCategories</returns>
    Friend Shared Function GetDataTableLike( _
        ByVal ParamArray aspParams() As SqlParameter _
        ) As clsDtPosPrinterCategories
        Using objMethodBenchmark As New modPerformance.TraceObject()
            Dim objDt As clsDtPosPrinterCategories

            Try
                Dim sbSql As New List(Of String)
                Dim strSql As String

                strSql = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"

                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If

                    ' Uses the same operator rule as GetDataRowLike: String values use LIKE and
                    ' every other value, including DBNull, uses "=". So one call can mix a LIKE on
                    ' one column with an exact match on another.
                    If TypeOf p.Value Is [String] Then
                        sbSql.Add("[" & p.ParameterName.Trim("@"c) & "] LIKE " & p.ParameterName)
                    Else
                        sbSql.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                    End If
                Next p

                If sbSql.Count > 0 Then
                    ' With no parameters there is no WHERE, and the whole table is returned
                    ' exactly as GetDataTable() would return it.
                    strSql &= " WHERE " & Join(sbSql.ToArray, " AND ")
                End If

                Using Cnct As New SqlConnection(g_strConnectionString)
                    Cnct.Open()

                    Using Cmd As New SqlCommand(strSql, Cnct)
                        Cmd.CommandTimeout = 60
                        ' The bound values must carry any LIKE wildcards themselves, since the SQL
                        ' text only holds placeholders.
                        Cmd.Parameters.AddRange(aspParams)

                        Using Sda As New SqlDataAdapter(Cmd)
                            objDt = New clsDtPosPrinterCategories
                            ' Every matching row is kept, unlike GetDataRowLike, which keeps only
                            ' the first.
                            Sda.Fill(objDt)
                        End Using
                    End Using

                    Cnct.Close()
                End Using
            Catch tex As System.Threading.ThreadAbortException
                objMethodBenchmark.Exception(tex)
                Throw
            Catch ex As Exception
                objMethodBenchmark.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataTable: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            Return objDt
        End Using
    End Function

    ''' <summary>
    ''' Fills and returns a clsDtPosPrinterCategories object with data from table PosPrinterCategories.
    ''' Note that only String fields will be compared as "LIKE". All other fields
    ''' will be treated as exact matches.
    ''' </summary>
    ''' <param name="strOrderBy">ORDER BY clause to be appended to the query.</param>
    ''' <param name="aspParams">SQL parameters for where clause.</param>
    ''' <returns>clsDtPosPrinterCategories</returns>
    Friend Shared Function GetDataTableLikeSort( _
        ByVal strOrderBy As String, _
        ByVal ParamArray aspParams() As SqlParameter _
        ) As clsDtPosPrinterCategories
        ' This works like GetDataTableLike with the ORDER BY rules of GetDataTableSort. strOrderBy
        ' must be a column list.
        Using objMethodBenchmark As New modPerformance.TraceObject()
            Dim objDt As clsDtPosPrinterCategories

            Try
                Dim sbSql As New List(Of String)
                Dim strSql As String

                strSql = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"

                For Each p As SqlParameter In aspParams
                    If Not p.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & p.ParameterName)
                    End If

                    If TypeOf p.Value Is [String] Then
                        ' A string such as "A%" bound as "@CategoryID" becomes "[CategoryID] LIKE
                        ' @CategoryID".
                        sbSql.Add("[" & p.ParameterName.Trim("@"c) & "] LIKE " & p.ParameterName)
                    Else
                        sbSql.Add("[" & p.ParameterName.Trim("@"c) & "] = " & p.ParameterName)
                    End If
                Next p

                If sbSql.Count > 0 Then
                    strSql &= " WHERE " & Join(sbSql.ToArray, " AND ")
                End If

                ' Appended after the mixed LIKE and "=" filter. For example, one numeric
                ' "@PosPrinterID" with an empty strOrderBy gives "... WHERE [PosPrinterID] =
                ' @PosPrinterID ORDER BY (SELECT NULL)".
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using Cnct As New SqlConnection(g_strConnectionString)
                    Cnct.Open()

                    Using Cmd As New SqlCommand(strSql, Cnct)
                        Cmd.CommandTimeout = 60
                        Cmd.Parameters.AddRange(aspParams)

                        Using Sda As New SqlDataAdapter(Cmd)
                            objDt = New clsDtPosPrinterCategories
                            ' Rows come back in the requested order; with the "(SELECT NULL)"
                            ' fallback their order is not fixed.
                            Sda.Fill(objDt)
                        End Using
                    End Using

                    Cnct.Close()
                End Using
            Catch tex As System.Threading.ThreadAbortException
                objMethodBenchmark.Exception(tex)
                Throw
            Catch ex As Exception
                objMethodBenchmark.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataTable: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            Return objDt
        End Using
    End Function

    ''' <summary>
    ''' Fills and returns a clsDtPosPrinterCategories object with data from table PosPrinterCategories.
    ''' </summary>
    ''' <param name="guidPosPrinterCategoryID">Parameter definition: uniqueidentifier</param>
    ''' <returns>clsDtPosPrinterCategories</returns>
    Friend Shared Function GetDataTable( _
        ByVal guidPosPrinterCategoryID As Guid _
        ) As clsDtPosPrinterCategories
        Using objMethodBenchmark As New modPerformance.TraceObject()
            Dim objDt As clsDtPosPrinterCategories

            Try
                ' Filters on the fixed key column, just as GetDataRow(Guid) does.
                Dim strSql As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories] WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID"

                Using Cnct As New SqlConnection(g_strConnectionString)
                    Cnct.Open()

                    Using Cmd As New SqlCommand(strSql, Cnct)
                        Cmd.CommandTimeout = 60
                        ' Binds the Guid by the same name that is written in the SQL text above.
                        Cmd.Parameters.AddWithValue("@PosPrinterCategoryID", guidPosPrinterCategoryID)

                        Using Sda As New SqlDataAdapter(Cmd)
                            objDt = New clsDtPosPrinterCategories
                            ' Returns a table of zero or more rows with this ID. Unlike
                            ' GetDataRow(Guid) it never returns Nothing for a missing ID.
                            Sda.Fill(objDt)
                        End Using
                    End Using

                    Cnct.Close()
                End Using
            Catch tex As System.Threading.ThreadAbortException
                objMethodBenchmark.Exception(tex)
                Throw
            Catch ex As Exception
                objMethodBenchmark.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataTable: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            Return objDt
        End Using
    End Function

    ''' <summary>
    ''' Fills and returns a clsDtPosPrinterCategories object with data from table PosPrinterCategories.
    ''' </summary>
    ''' <param name="strOrderBy">ORDER BY clause to be appended to the query.</param>
    ''' <param name="guidPosPrinterCategoryID">Parameter definition: uniqueidentifier</param>
    ''' <returns>clsDtPosPrinterCategories</returns>
    Friend Shared Function GetDataTableSort( _
        ByVal strOrderBy As String, _
        ByVal guidPosPrinterCategoryID As Guid _
        ) As clsDtPosPrinterCategories
        Using objMethodBenchmark As New modPerformance.TraceObject()
            Dim objDt As clsDtPosPrinterCategories

            Try
                ' ORDER BY follows the fixed key filter and uses the same "(SELECT NULL)" fallback
                ' for an empty strOrderBy. The sort only affects the result when more than one row
                ' carries this ID.
                Dim strSql As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories] WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using Cnct As New SqlConnection(g_strConnectionString)
                    Cnct.Open()

                    Using Cmd As New SqlCommand(strSql, Cnct)
                        Cmd.CommandTimeout = 60
                        ' Only the key is bound; strOrderBy is part of the command text, not a
                        ' parameter.
                        Cmd.Parameters.AddWithValue("@PosPrinterCategoryID", guidPosPrinterCategoryID)

                        Using Sda As New SqlDataAdapter(Cmd)
                            objDt = New clsDtPosPrinterCategories
                            ' The rows are loaded in the order the sort requested.
                            Sda.Fill(objDt)
                        End Using
                    End Using

                    Cnct.Close()
                End Using
            Catch tex As System.Threading.ThreadAbortException
                objMethodBenchmark.Exception(tex)
                Throw
            Catch ex As Exception
                objMethodBenchmark.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataTable: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            Return objDt
        End Using
    End Function

    ''' <summary>
    ''' Fills and returns a clsDsPosPrinterCategories object with data from table PosPrinterCategories.
    ''' </summary>
    ''' <returns>clsDsPosPrinterCategories</returns>
    Friend Shared Function GetDataSet() As clsDsPosPrinterCategories
        Using objMethodBenchmark As New modPerformance.TraceObject()
            ' Assigned only inside the Using, as in the table helpers, so every path that reaches
            ' the Return has filled it.
            Dim objDs As clsDsPosPrinterCategories

            Try
                ' Reads the whole table without a filter or sort.
                Dim strSql As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"

                Using Cnct As New SqlConnection(g_strConnectionString)
                    Cnct.Open()

                    Using Cmd As New SqlCommand(strSql, Cnct)
                        Cmd.CommandTimeout = 60

                        Using Sda As New SqlDataAdapter(Cmd)
                            ' A new typed data set per call, returned to the caller and not kept
                            ' by this class.
                            objDs = New clsDsPosPrinterCategories
                            ' Passing the table name makes Fill put the rows into the data set's
                            ' table called "PosPrinterCategories". If the typed set has no such
                            ' table, the adapter creates one with that name.
                            Sda.Fill(objDs, "PosPrinterCategories")
                        End Using
                    End Using

                    Cnct.Close()
                End Using
            Catch tex As System.Threading.ThreadAbortException
                objMethodBenchmark.Exception(tex)
                Throw
            Catch ex As Exception
                objMethodBenchmark.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataSet: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try

            ' The filled data set is returned. An empty source table still gives a data set, only
            ' with no rows.
            Return objDs
        End Using
    End Function

End Class

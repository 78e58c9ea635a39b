' Reads rows of the PosLoyaltyAppFiles table (PosLoyaltyAppFileID, FileName, FileData) from SQL
' Server, either as a clsDtPosLoyaltyAppFiles table or as a single clsDrPosLoyaltyAppFiles row.
' Every call opens its own connection from g_strConnectionString and closes it before returning.
' Each method builds a SELECT text, may add a WHERE clause, and may add an ORDER BY that
' ValidatedOrderBy checks first. The WHERE clause either tests the ID or is built from caller
' SqlParameters whose names double as column names. A SqlDataAdapter then fills a new table. All
' methods share one error path: the exception is handed to a TraceObject, thread aborts are
' rethrown unchanged, and anything else is wrapped in an ApplicationException that names the
' table.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Threading

Partial Public NotInheritable Class clsDbPosLoyaltyAppFiles

#Region " GetDataRow - Parameterless "

    ''' <summary>
    ''' Returns a clsDrPosLoyaltyAppFiles object for the first row in the PosLoyaltyAppFiles table.
    ''' </summary>
    Friend Shared Function GetDataRow() As clsDrPosLoyaltyAppFiles
        ' Returns the first row the server sends back for an unfiltered SELECT, or Nothing when
        ' the table is empty. The TraceObject lives for the whole call so it can receive any
        ' exception before it leaves the method.
        Using to1 As New TraceObject

            Dim drPosLoyaltyAppFiles As clsDrPosLoyaltyAppFiles = Nothing

            Try
                ' There is no WHERE or ORDER BY here, so which row comes back first is up to the
                ' server and may change between calls.
                Dim strSql As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"
                ' A new connection per call means no connection state is shared between these
                ' methods. The Using block disposes it even when Fill throws, so the explicit
                ' Close only matters on the success path.
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        ' A query still running after 60 seconds is cancelled. The resulting
                        ' SqlException reaches the general catch and is wrapped like any other
                        ' failure.
                        cmd.CommandTimeout = 60
                        Using da As New SqlDataAdapter(cmd)
                            Using dt As New clsDtPosLoyaltyAppFiles
                                da.Fill(dt)
                                ' Only row 0 is kept. With two or more rows the rest are dropped,
                                ' and with zero rows the result stays Nothing.
                                If dt.Rows.Count > 0 Then drPosLoyaltyAppFiles = dt.Rows(0)
                            End Using
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex1 As ThreadAbortException
                ' The ThreadAbortException clause must come before the general one, or the general
                ' clause would catch the abort and wrap it. Here it is logged and rethrown as is,
                ' so callers still see a thread abort.
                to1.Exception(ex1)
                Throw
            Catch ex As Exception
                to1.Exception(ex)
                ' Any other failure is logged and then wrapped, so callers get an
                ' ApplicationException whose message starts with the method and table names, with
                ' the SQL or validation error kept as InnerException.
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataRow: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try

            ' Reached only when the Try block finished, because both catch clauses throw. Callers
            ' must check for Nothing, which means no row matched.
            Return drPosLoyaltyAppFiles
        End Using
    End Function

#End Region

#Region " GetDataRow - Multiple Primary Key Field Parameter(s) with SQL Parameters "

    ''' <summary>
    ''' Returns a clsDrPosLoyaltyAppFiles object for the requested row of the PosLoyaltyAppFiles table.
    ''' </summary>
    ''' <param name="aspParams">An array of SQL parameters which is used to query the
    ''' PosLoyaltyAppFiles table.</param>
    Friend Shared Function GetDataRow(ParamArray aspParams() As SqlParameter) As clsDrPosLoyaltyAppFiles
        ' Filters by equality on one column per parameter, joins the tests with AND, and returns
        ' the first matching row or Nothing. The names of the parameters decide which columns are
        ' tested, so each name must be "@" followed by an existing column name.
        Using to1 As New TraceObject

            Dim drPosLoyaltyAppFiles As clsDrPosLoyaltyAppFiles = Nothing

            Try
                ' One "[Column] = @Column" text is collected per parameter, and they are joined
                ' only after the loop so the WHERE keyword appears at most once.
                Dim colClauses As New List(Of String)
                Dim strSql As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"
                Dim sglParam As SqlParameter
                For Each sglParam In aspParams
                    ' The check runs before any SQL is sent. A missing "@" throws here, and the
                    ' general catch then wraps that exception a second time.
                    If sglParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sglParam.ParameterName)
                    ' Trim removes the "@" so the rest can serve as the column name. For example,
                    ' "@FileName" becomes "[FileName] = @FileName", and the parameter's value is
                    ' then bound to that placeholder.
                    colClauses.Add("[" & sglParam.ParameterName.Trim("@"c) & "] = " & sglParam.ParameterName)
                Next
                ' With no parameters the list is empty and no WHERE is added, so the call behaves
                ' like the parameterless GetDataRow and returns the first row of the whole table.
                If colClauses.Count > 0 Then strSql &= " WHERE " & Join(colClauses.ToArray, " AND ")

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        ' ADO.NET lets a SqlParameter belong to only one parameter collection, so
                        ' each call needs parameter objects that are not already attached to
                        ' another command.
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            Using dt As New clsDtPosLoyaltyAppFiles
                                da.Fill(dt)
                                ' Several matches are possible when the filters do not cover the
                                ' whole key. Only the first is returned, in whatever order the
                                ' server sends rows.
                                If dt.Rows.Count > 0 Then drPosLoyaltyAppFiles = dt.Rows(0)
                            End Using
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex1 As ThreadAbortException
                to1.Exception(ex1)
                Throw
            Catch ex As Exception
                to1.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataRow: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try

            Return drPosLoyaltyAppFiles
        End Using
    End Function

#End Region

#Region " GetDataRowLike - Multiple Primary Key Field Parameter(s) with SQL Parameters "

    ''' <summary>
    ''' Returns a clsDrPosLoyaltyAppFiles object for the requested row of the PosLoyaltyAppFiles table.
    ''' </summary>
    ''' <param name="aspParams">An array of SQL parameters which is used to query the
    ''' PosLoyaltyAppFiles table with the LIKE operator when querying strings.</param>
    Friend Shared Function GetDataRowLike(ParamArray aspParams() As SqlParameter) As clsDrPosLoyaltyAppFiles
        ' Works like the equality overload of GetDataRow, except that parameters holding strings
        ' are compared with LIKE. The caller therefore controls matching through SQL wildcards in
        ' the value itself.
        Using to1 As New TraceObject

            Dim drPosLoyaltyAppFiles As clsDrPosLoyaltyAppFiles = Nothing

            Try
                Dim colClauses As New List(Of String)
                Dim strSql As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"
                Dim sglParam As SqlParameter
                For Each sglParam In aspParams
                    If sglParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sglParam.ParameterName)
                    ' The branch depends on the runtime type of Value, not on the parameter's
                    ' SqlDbType. For example, "@FileName" holding "%.zip" gives "[FileName] LIKE
                    ' @FileName" and matches every name ending in .zip, while a string without
                    ' wildcards behaves much like equality.
                    If TypeOf sglParam.Value Is String Then
                        colClauses.Add("[" & sglParam.ParameterName.Trim("@"c) & "] LIKE " & sglParam.ParameterName)
                    Else
                        ' Non-string values such as a Guid use "=". So do DBNull and Nothing, and
                        ' comparing a column to NULL with "=" matches no rows under the default
                        ' ANSI null handling.
                        colClauses.Add("[" & sglParam.ParameterName.Trim("@"c) & "] = " & sglParam.ParameterName)
                    End If
                Next
                If colClauses.Count > 0 Then strSql &= " WHERE " & Join(colClauses.ToArray, " AND ")

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            Using dt As New clsDtPosLoyaltyAppFiles
                                da.Fill(dt)
                                If dt.Rows.Count > 0 Then drPosLoyaltyAppFiles = dt.Rows(0)
                            End Using
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex1 As ThreadAbortException
                to1.Exception(ex1)
                Throw
            Catch ex As Exception
                to1.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataRow: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try

            Return drPosLoyaltyAppFiles
        End Using
    End Function

#End Region

#Region " GetDataRow - Primary Key Field Parameter(s) "

    ''' <summary>
    ''' Returns a clsDrPosLoyaltyAppFiles object for the requested row of the PosLoyaltyAppFiles table.
    ''' </summary>
    ''' <param name="guidPosLoyaltyAppFileID">The PosLoyaltyAppFileID of the row.</param>
    Friend Shared Function GetDataRow(ByVal guidPosLoyaltyAppFileID As Guid) As clsDrPosLoyaltyAppFiles
        ' Looks up a row by its PosLoyaltyAppFileID and returns it, or Nothing when no row has
        ' that ID. Guid.Empty is sent like any other value.
        Using to1 As New TraceObject

            Dim drPosLoyaltyAppFiles As clsDrPosLoyaltyAppFiles = Nothing

            Try
                Dim strSql As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles] WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the Guid, so the parameter is sent
                        ' as a uniqueidentifier and the ID never appears in the SQL text.
                        cmd.Parameters.AddWithValue("@PosLoyaltyAppFileID", guidPosLoyaltyAppFileID)
                        Using da As New SqlDataAdapter(cmd)
                            Using dt As New clsDtPosLoyaltyAppFiles
                                da.Fill(dt)
                                ' If more than one row shares the ID, only the first one is
                                ' returned.
                                If dt.Rows.Count > 0 Then drPosLoyaltyAppFiles = dt.Rows(0)
                            End Using
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex1 As ThreadAbortException
                to1.Exception(ex1)
                Throw
            Catch ex As Exception
                to1.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataRow: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try

            Return drPosLoyaltyAppFiles
        End Using
    End Function

#End Region

#Region " GetDataTable - Parameterless "

    ''' <summary>
    ''' Returns a clsDtPosLoyaltyAppFiles object for the PosLoyaltyAppFiles table.
    ''' </summary>
    Friend Shared Function GetDataTable() As clsDtPosLoyaltyAppFiles
        ' Loads every row of the table into a new clsDtPosLoyaltyAppFiles. Each row carries the
        ' full FileData column, so the memory used grows with the total size of the stored files.
        Using to1 As New TraceObject

            Dim dtPosLoyaltyAppFiles As clsDtPosLoyaltyAppFiles
            Try
                Dim strSql As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        Using da As New SqlDataAdapter(cmd)
                            ' The table is created only after the connection opened, and it is not
                            ' disposed here because ownership passes to the caller. An empty
                            ' table, not Nothing, is returned when there are no rows.
                            dtPosLoyaltyAppFiles = New clsDtPosLoyaltyAppFiles
                            da.Fill(dtPosLoyaltyAppFiles)
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex1 As ThreadAbortException
                to1.Exception(ex1)
                Throw
            Catch ex As Exception
                to1.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataTable: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try

            ' Reached only on success, since both catch clauses throw, so the table variable is
            ' always assigned at this point.
            Return dtPosLoyaltyAppFiles
        End Using
    End Function

#End Region

#Region " GetDataTableSort - Parameterless "

    ''' <summary>
    ''' Returns a clsDtPosLoyaltyAppFiles object for the PosLoyaltyAppFiles table.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String) As clsDtPosLoyaltyAppFiles
        ' Loads all rows sorted by the caller's ORDER BY text, which is checked by
        ' ValidatedOrderBy before anything is sent.
        Using to1 As New TraceObject

            Dim dtPosLoyaltyAppFiles As clsDtPosLoyaltyAppFiles
            Try
                ' Validation happens while the SQL text is being built, before the connection
                ' opens. A rejected clause throws inside the Try and comes out wrapped, with
                ' "Invalid ORDER BY clause" in the inner message.
                Dim strSql As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles] ORDER BY " & ValidatedOrderBy(strOrderBy)
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        Using da As New SqlDataAdapter(cmd)
                            dtPosLoyaltyAppFiles = New clsDtPosLoyaltyAppFiles
                            da.Fill(dtPosLoyaltyAppFiles)
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex1 As ThreadAbortException
                to1.Exception(ex1)
                Throw
            Catch ex As Exception
                to1.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataTable: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try

            Return dtPosLoyaltyAppFiles
        End Using
    End Function

#End Region

#Region " GetDataTable - Multiple Foreign Key Field Parameter(s) with SQL Parameters "

    ''' <summary>
    ''' Returns a clsDtPosLoyaltyAppFiles object for the PosLoyaltyAppFiles table.
    ''' </summary>
    ''' <param name="aspParams">SQL parameters which is used to query the
    ''' PosLoyaltyAppFiles table.</param>
    Friend Shared Function GetDataTable(ParamArray aspParams() As SqlParameter) As clsDtPosLoyaltyAppFiles
        ' Returns every row whose columns equal the given parameter values, all joined with AND.
        ' With no parameters it returns the whole table.
        Using to1 As New TraceObject

            Dim dtPosLoyaltyAppFiles As clsDtPosLoyaltyAppFiles
            Try
                Dim colClauses As New List(Of String)
                Dim strSql As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"
                Dim sglParam As SqlParameter
                For Each sglParam In aspParams
                    If sglParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sglParam.ParameterName)
                    colClauses.Add("[" & sglParam.ParameterName.Trim("@"c) & "] = " & sglParam.ParameterName)
                Next
                ' Example: "@FileName" and "@PosLoyaltyAppFileID" produce "WHERE [FileName] =
                ' @FileName AND [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID".
                If colClauses.Count > 0 Then strSql &= " WHERE " & Join(colClauses.ToArray, " AND ")

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            dtPosLoyaltyAppFiles = New clsDtPosLoyaltyAppFiles
                            da.Fill(dtPosLoyaltyAppFiles)
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex1 As ThreadAbortException
                to1.Exception(ex1)
                Throw
            Catch ex As Exception
                to1.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataTable: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try

            Return dtPosLoyaltyAppFiles
        End Using
    End Function

    ''' <summary>
    ''' Returns a clsDtPosLoyaltyAppFiles object for the PosLoyaltyAppFiles table.
    ''' </summary>
    ''' <param name="strOrderBy">The order of the rows.</param>
    ''' <param name="aspParams">SQL parameters which is used to query the
    ''' PosLoyaltyAppFiles table.</param>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtPosLoyaltyAppFiles
        ' Combines the equality filter of GetDataTable with a validated sort. Both the WHERE and
        ' the ORDER BY parts are appended to the same SQL text.
        Using to1 As New TraceObject

            Dim dtPosLoyaltyAppFiles As clsDtPosLoyaltyAppFiles
            Try
                Dim colClauses As New List(Of String)
                Dim strSql As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"
                Dim sglParam As SqlParameter
                For Each sglParam In aspParams
                    If sglParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sglParam.ParameterName)
                    colClauses.Add("[" & sglParam.ParameterName.Trim("@"c) & "] = " & sglParam.ParameterName)
                Next
                If colClauses.Count > 0 Then strSql &= " WHERE " & Join(colClauses.ToArray, " AND ")

                ' The ORDER BY must come after the WHERE clause to be valid SQL, so it is appended
                ' only once every parameter clause is in place. When strOrderBy is empty,
                ' ValidatedOrderBy supplies "(SELECT NULL)" so the keyword still has an expression
                ' after it.
                strSql &= " ORDER BY " & ValidatedOrderBy(strOrderBy)

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            dtPosLoyaltyAppFiles = New clsDtPosLoyaltyAppFiles
                            da.Fill(dtPosLoyaltyAppFiles)
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex1 As ThreadAbortException
                to1.Exception(ex1)
                Throw
            Catch ex As Exception
                to1.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataTable: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try

            Return dtPosLoyaltyAppFiles
        End Using
    End Function

#End Region

#Region " GetDataTableLike - Multiple Foreign Key Field Parameter(s) with SQL Parameters "

    ''' <summary>
    ''' Returns a clsDtPosLoyaltyAppFiles object for the PosLoyaltyAppFiles table.
    ''' </summary>
    ''' <param name="aspParams">SQL parameters which is used to query the
    ''' PosLoyaltyAppFiles table with the LIKE operator when querying strings.</param>
    Friend Shared Function GetDataTableLike(ParamArray aspParams() As SqlParameter) As clsDtPosLoyaltyAppFiles
        ' Returns every row matching the parameters, using LIKE for string values and "=" for
        ' others, and an empty table when nothing matches.
        Using to1 As New TraceObject

            Dim dtPosLoyaltyAppFiles As clsDtPosLoyaltyAppFiles
            Try
                Dim colClauses As New List(Of String)
                Dim strSql As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"
                Dim sglParam As SqlParameter
                For Each sglParam In aspParams
                    If sglParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sglParam.ParameterName)
                    ' Example: "@FileName" = "app%" together with a Guid "@PosLoyaltyAppFileID"
                    ' gives "[FileName] LIKE @FileName AND [PosLoyaltyAppFileID] =
                    ' @PosLoyaltyAppFileID".
                    If TypeOf sglParam.Value Is String Then
                        colClauses.Add("[" & sglParam.ParameterName.Trim("@"c) & "] LIKE " & sglParam.ParameterName)
                    Else
                        colClauses.Add("[" & sglParam.ParameterName.Trim("@"c) & "] = " & sglParam.ParameterName)
                    End If
                Next
                If colClauses.Count > 0 Then strSql &= " WHERE " & Join(colClauses.ToArray, " AND ")

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            dtPosLoyaltyAppFiles = New clsDtPosLoyaltyAppFiles
                            da.Fill(dtPosLoyaltyAppFiles)
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex1 As ThreadAbortException
                to1.Exception(ex1)
                Throw
            Catch ex As Exception
                to1.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataTable: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try

            Return dtPosLoyaltyAppFiles
        End Using
    End Function

    ''' <summary>
    ''' Returns a clsDtPosLoyaltyAppFiles object for the PosLoyaltyAppFiles table.
    ''' </summary>
    ''' <param name="strOrderBy">The order of the rows.</param>
    ''' <param name="aspParams">SQL parameters which is used to query the
    ''' PosLoyaltyAppFiles table with the LIKE operator when querying strings.</param>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDtPosLoyaltyAppFiles
        ' Same filter as GetDataTableLike, followed by a validated ORDER BY. This lets wildcard
        ' searches come back in a fixed order.
        Using to1 As New TraceObject

            Dim dtPosLoyaltyAppFiles As clsDtPosLoyaltyAppFiles
            Try
                Dim colClauses As New List(Of String)
                Dim strSql As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles]"
                Dim sglParam As SqlParameter
                For Each sglParam In aspParams
                    If sglParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sglParam.ParameterName)
                    If TypeOf sglParam.Value Is String Then
                        colClauses.Add("[" & sglParam.ParameterName.Trim("@"c) & "] LIKE " & sglParam.ParameterName)
                    Else
                        colClauses.Add("[" & sglParam.ParameterName.Trim("@"c) & "] = " & sglParam.ParameterName)
                    End If
                Next
                If colClauses.Count > 0 Then strSql &= " WHERE " & Join(colClauses.ToArray, " AND ")

                ' Appended after the optional WHERE clause for the same grammar reason as in
                ' GetDataTableSort. With no parameters the text becomes a plain SELECT with ORDER
                ' BY.
                strSql &= " ORDER BY " & ValidatedOrderBy(strOrderBy)

                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddRange(aspParams)
                        Using da As New SqlDataAdapter(cmd)
                            dtPosLoyaltyAppFiles = New clsDtPosLoyaltyAppFiles
                            da.Fill(dtPosLoyaltyAppFiles)
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex1 As ThreadAbortException
                to1.Exception(ex1)
                Throw
            Catch ex As Exception
                to1.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataTable: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try

            Return dtPosLoyaltyAppFiles
        End Using
    End Function

#End Region

#Region " GetDataTable - Multiple Foreign Key Field Parameter(s) "

    ''' <summary>
    ''' Returns a clsDtPosLoyaltyAppFiles object for the PosLoyaltyAppFiles table.
    ''' </summary>
    ''' <param name="guidPosLoyaltyAppFileID">The PosLoyaltyAppFileID of the row.</param>
    Friend Shared Function GetDataTable(ByVal guidPosLoyaltyAppFileID As Guid) As clsDtPosLoyaltyAppFiles
        ' Returns a table holding the rows whose PosLoyaltyAppFileID equals the given Guid. The
        ' table is empty, not Nothing, when there is no match.
        Using to1 As New TraceObject

            Dim dtPosLoyaltyAppFiles As clsDtPosLoyaltyAppFiles
            Try
                Dim strSql As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles] WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID"
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        ' Sent as a typed uniqueidentifier parameter, so the same SQL text is used
                        ' for every ID.
                        cmd.Parameters.AddWithValue("@PosLoyaltyAppFileID", guidPosLoyaltyAppFileID)
                        Using da As New SqlDataAdapter(cmd)
                            dtPosLoyaltyAppFiles = New clsDtPosLoyaltyAppFiles
                            da.Fill(dtPosLoyaltyAppFiles)
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex1 As ThreadAbortException
                to1.Exception(ex1)
                Throw
            Catch ex As Exception
                to1.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataTable: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try

            Return dtPosLoyaltyAppFiles
        End Using
    End Function

    ''' <summary>
    ''' Returns a clsDtPosLoyaltyAppFiles object for the PosLoyaltyAppFiles table.
    ''' </summary>
    ''' <param name="strOrderBy">The order of the rows.</param>
    ''' <param name="guidPosLoyaltyAppFileID">The PosLoyaltyAppFileID of the row.</param>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal guidPosLoyaltyAppFileID As Guid) As clsDtPosLoyaltyAppFiles
        ' Filters by ID and then sorts by the validated clause. The ORDER BY only changes the
        ' result when several rows share the ID.
        Using to1 As New TraceObject

            Dim dtPosLoyaltyAppFiles As clsDtPosLoyaltyAppFiles
            Try
                ' ValidatedOrderBy runs while the string is built, before the connection opens, so
                ' a bad clause never reaches the server.
                Dim strSql As String = "SELECT [PosLoyaltyAppFileID], [FileName], [FileData] FROM [PosLoyaltyAppFiles] WHERE [PosLoyaltyAppFileID] = @PosLoyaltyAppFileID ORDER BY " & ValidatedOrderBy(strOrderBy)
                Using cn As New SqlConnection(g_strConnectionString)
                    cn.Open()
                    Using cmd As New SqlCommand(strSql, cn)
                        cmd.CommandTimeout = 60
                        cmd.Parameters.AddWithValue("@PosLoyaltyAppFileID", guidPosLoyaltyAppFileID)
                        Using da As New SqlDataAdapter(cmd)
                            dtPosLoyaltyAppFiles = New clsDtPosLoyaltyAppFiles
                            da.Fill(dtPosLoyaltyAppFiles)
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch ex1 As ThreadAbortException
                to1.Exception(ex1)
                Throw
            Catch ex As Exception
                to1.Exception(ex)
                Throw New ApplicationException("clsDbPosLoyaltyAppFiles.GetDataTable: Error retrieving data from table ""PosLoyaltyAppFiles"": " & ex.Message, ex)
            End Try

            Return dtPosLoyaltyAppFiles
        End Using
    End Function

#End Region

    ''' <summary>
    ''' Returns the ORDER BY clause unchanged if it holds only column names, brackets, dots, commas and sort keywords.
    ''' </summary>
    Private Shared Function ValidatedOrderBy(ByVal strOrderBy As String) As String
        ' SQL Server accepts "(SELECT NULL)" as an ORDER BY expression that imposes no order, so
        ' callers can pass Nothing or "" and still get a valid statement.
        If String.IsNullOrEmpty(strOrderBy) Then Return "(SELECT NULL)"
        ' The pattern allows only a comma-separated list of column names, each optionally bracketed
        ' and dot-qualified and optionally followed by ASC or DESC.
        ' "[FileName] DESC, PosLoyaltyAppFileID" passes; anything with a quote, semicolon, hyphen
        ' or parenthesis throws. \w also matches letters outside ASCII.
        If strOrderBy IsNot Nothing AndAlso Not Regex.IsMatch(strOrderBy, "^\s*((\[[\w\s]+\]|\w+)(\.(\[[\w\s]+\]|\w+))*(\s+(ASC|DESC))?(\s*,\s*(\[[\w\s]+\]|\w+)(\.(\[[\w\s]+\]|\w+))*(\s+(ASC|DESC))?)*)?\s*$", RegexOptions.IgnoreCase) Then
            ' Every caller invokes this inside its Try block, so this exception is logged and
            ' wrapped in the caller's own ApplicationException.
            Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        ' The accepted text is returned exactly as given, including spacing and letter case, so it
        ' goes straight into the SQL.
        Return strOrderBy
    End Function

End Class

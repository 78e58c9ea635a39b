' Reads rows from the SaleDemographic table, always selecting the same five columns. It returns
' them either as a typed clsDtSaleDemographic data table or inside a typed clsDsSaleDemographic
' dataset. The parameter-array variants turn each SqlParameter into a WHERE condition: the column
' is the parameter name without its '@', and conditions are joined with AND. The Like variants use
' LIKE for string values, and the Sort variants append an ORDER BY. Every function opens its own
' connection from g_strConnectionString, runs one command with a 60-second timeout, fills the
' result through a SqlDataAdapter and disposes everything before returning. Failures are reported
' to a per-call TraceObject and rethrown, wrapped in an ApplicationException except for thread
' aborts.
Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbSaleDemographic

#Region " GetData functions "

    ' Use this function to return rows with a where clause
    ' Get a typed datatable
    ' usage: Dim dt As New clsDbSaleDemographic.clsDtSaleDemographic
    ' dt = clsDbSaleDemographic.GetDataTable(whereClauses)
    Friend Shared Function GetDataTable(ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtSaleDemographic
        ' The trace object lives for the whole call, and its Using block disposes it on every exit
        ' path, including when an exception leaves the function. The Catch blocks below report
        ' each failure to it before rethrowing.
        Using otiTrace As GalneVan.modPerformance.TraceObject = New GalneVan.modPerformance.TraceObject()
            ' Anything thrown inside this Try reaches the Catch blocks, including the '@' check
            ' below. A bad parameter name therefore reaches the caller as an ApplicationException
            ' whose message starts with "clsDbSaleDemographic.GetDataTable: Error retrieving data"
            ' and which wraps the original exception.
            Try
                ' Get the command object
                Dim strSQL As String
                ' One condition text is collected per parameter, in the order the parameters were
                ' passed, so the WHERE clause lists its conditions in argument order.
                Dim lstrQuery As New List(Of String)
                Dim dt As clsDtSaleDemographic
                strSQL = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"
                'add params
                For Each lparam As SqlParameter In aspParams

                    ' The column name comes from the parameter name, so each name must start with
                    ' '@' and, once the '@' is removed, match a column of SaleDemographic. This
                    ' check runs before any connection is opened, so a bad name costs no database
                    ' round trip.
                    If lparam.ParameterName.StartsWith("@") = False THen
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lparam.ParameterName)
                    Else
                        ' Example: a parameter named "@SaleID" with value 7 gives "[SaleID] =
                        ' @SaleID". Only the name goes into the SQL text; the value 7 travels
                        ' separately as a parameter. Trim strips '@' characters from both ends of
                        ' the name.
                        lstrQuery.Add("[" & lparam.ParameterName.Trim("@") & "] = " & lparam.ParameterName)
                    End If
                Next
                ' With no parameters the list stays empty and no WHERE is added, so every row is
                ' returned. Two parameters, @SaleID and @Gender, give "... WHERE [SaleID] =
                ' @SaleID AND [Gender] = @Gender".
                If lstrQuery.Count > 0 Then strSQL = strSQL & " WHERE " & Join(lstrQuery.ToArray, " AND ")
                ' Each call opens and disposes its own connection. Nothing is shared between
                ' calls, and the filled table stays usable after the connection is gone.
                Using sqlConn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlcomm As New System.Data.SqlClient.SqlCommand(strSQL, sqlConn)
                        ' Timeout in seconds for this single query; it applies to the Fill below.
                        sqlcomm.CommandTimeout = 60
                        ' The same SqlParameter objects whose names built the WHERE text are
                        ' attached here. This binds each @name in the SQL to its value, so names
                        ' and conditions always correspond one to one.
                        sqlcomm.Parameters.AddRange(aspParams)
                        Using sqlAdapt As New System.Data.SqlClient.SqlDataAdapter(sqlcomm)
                            ' Fill the strongly typed data table
                            dt = New clsDtSaleDemographic()
                            ' Fill loads the matching rows into the typed table. When nothing
                            ' matches, the table is returned empty rather than Nothing.
                            sqlAdapt.Fill(dt)
                        End Using
                    End Using
                    sqlConn.Close()
                End Using
                Return dt
            Catch exThread As System.Threading.ThreadAbortException
                ' A thread abort is reported and then rethrown as it is, not wrapped, so callers
                ' still see a ThreadAbortException and not an ApplicationException.
                otiTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                ' Every other failure, such as a connection error, an SQL error or a bad parameter
                ' name, is reported and then wrapped. The original is kept as InnerException and
                ' its message is appended after the fixed prefix.
                otiTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataTable: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds the same filter as GetDataTable with a parameter array, then sorts the result.
    ''' Because the parameter array must come last, the order string is always the first argument,
    ''' even when it is empty.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtSaleDemographic
        Using otiTrace As GalneVan.modPerformance.TraceObject = New GalneVan.modPerformance.TraceObject()
            Try
                ' Get the command object
                Dim strSQL As String
                ' Collects the WHERE conditions exactly as in GetDataTable, one per parameter.
                Dim lstrQuery As New List(Of String)
                Dim dt As clsDtSaleDemographic
                strSQL = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"
                'add params
                For Each lparam As SqlParameter In aspParams

                    ' Same name rule as the unsorted version: a missing '@' stops the call before
                    ' the connection is opened.
                    If lparam.ParameterName.StartsWith("@") = False THen
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lparam.ParameterName)
                    Else
                        lstrQuery.Add("[" & lparam.ParameterName.Trim("@") & "] = " & lparam.ParameterName)
                    End If
                Next
                ' The WHERE is attached before the ORDER BY text below, which keeps the clauses in
                ' the order SQL requires.
                If lstrQuery.Count > 0 Then strSQL = strSQL & " WHERE " & Join(lstrQuery.ToArray, " AND ")
                ' strOrderBy is appended exactly as given, so it must be a complete SQL ordering
                ' list such as "[Age] DESC, [SaleID]".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using sqlConn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlcomm As New System.Data.SqlClient.SqlCommand(strSQL, sqlConn)
                        sqlcomm.CommandTimeout = 60
                        ' Binds the filter values; the order string is part of the SQL text and
                        ' carries no parameters of its own.
                        sqlcomm.Parameters.AddRange(aspParams)
                        Using sqlAdapt As New System.Data.SqlClient.SqlDataAdapter(sqlcomm)
                            ' Fill the strongly typed data table
                            dt = New clsDtSaleDemographic()
                            sqlAdapt.Fill(dt)
                        End Using
                    End Using
                    sqlConn.Close()
                End Using
                Return dt
            Catch exThread As System.Threading.ThreadAbortException
                otiTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                otiTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataTable: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' Use this function to return rows with a where clause
    ' Get a typed datatable
    ' usage: Dim dt As New clsDbSaleDemographic.clsDtSaleDemographic
    ' dt = clsDbSaleDemographic.GetDataTableLike(whereClauses)
    Friend Shared Function GetDataTableLike(ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtSaleDemographic
        ' Works like GetDataTable with a parameter array, except that string values are matched
        ' with LIKE. The caller therefore puts any wildcards into the value itself, for example
        ' "M%".
        Using otiTrace As GalneVan.modPerformance.TraceObject = New GalneVan.modPerformance.TraceObject()
            Try
                ' Get the command object
                Dim strSQL As String
                Dim lstrQuery As New List(Of String)
                Dim dt As clsDtSaleDemographic
                strSQL = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"
                'add params
                For Each lparam As SqlParameter In aspParams

                    ' Names are checked before the operator is chosen, so the '@' rule is the same
                    ' as in the equality-only variants.
                    If lparam.ParameterName.StartsWith("@") = False THen
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lparam.ParameterName)
                    Else
                        ' The operator depends on the runtime type of Value. A String "M%" on
                        ' @Gender gives "[Gender] LIKE @Gender", while an Integer 30 on @Age gives
                        ' "[Age] = @Age". A value of Nothing or DBNull is not a String, so it
                        ' takes the '=' branch.
                        If TypeOf lparam.Value Is String Then
                            lstrQuery.Add("[" & lparam.ParameterName.Trim("@") & "] LIKE " & lparam.ParameterName)
                        Else
                            lstrQuery.Add("[" & lparam.ParameterName.Trim("@") & "] = " & lparam.ParameterName)
                        End If
                    End If
                Next
                ' Mixed conditions are still joined with AND, for example "[Gender] LIKE @Gender
                ' AND [Age] = @Age".
                If lstrQuery.Count > 0 Then strSQL = strSQL & " WHERE " & Join(lstrQuery.ToArray, " AND ")
                Using sqlConn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlcomm As New System.Data.SqlClient.SqlCommand(strSQL, sqlConn)
                        sqlcomm.CommandTimeout = 60
                        sqlcomm.Parameters.AddRange(aspParams)
                        Using sqlAdapt As New System.Data.SqlClient.SqlDataAdapter(sqlcomm)
                            ' Fill the strongly typed data table
                            dt = New clsDtSaleDemographic()
                            ' Rows that satisfy every condition are loaded into a new typed table,
                            ' which is returned to the caller.
                            sqlAdapt.Fill(dt)
                        End Using
                    End Using
                    sqlConn.Close()
                End Using
                Return dt
            Catch exThread As System.Threading.ThreadAbortException
                otiTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                otiTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataTable: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the LIKE filtering of GetDataTableLike with the ORDER BY handling of
    ''' GetDataTableSort. Filtering and sorting follow the same rules as in those two functions.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDtSaleDemographic
        Using otiTrace As GalneVan.modPerformance.TraceObject = New GalneVan.modPerformance.TraceObject()
            Try
                ' Get the command object
                Dim strSQL As String
                Dim lstrQuery As New List(Of String)
                Dim dt As clsDtSaleDemographic
                strSQL = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"
                'add params
                For Each lparam As SqlParameter In aspParams

                    If lparam.ParameterName.StartsWith("@") = False THen
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lparam.ParameterName)
                    Else
                        ' As in GetDataTableLike, only String values switch to LIKE; numeric and
                        ' boolean values stay as equality tests.
                        If TypeOf lparam.Value Is String Then
                            lstrQuery.Add("[" & lparam.ParameterName.Trim("@") & "] LIKE " & lparam.ParameterName)
                        Else
                            lstrQuery.Add("[" & lparam.ParameterName.Trim("@") & "] = " & lparam.ParameterName)
                        End If
                    End If
                Next
                If lstrQuery.Count > 0 Then strSQL = strSQL & " WHERE " & Join(lstrQuery.ToArray, " AND ")
                ' When strOrderBy is Nothing or empty, "ORDER BY (SELECT NULL)" keeps the
                ' statement valid without naming a column. Rows then come back in whatever order
                ' the server produces.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using sqlConn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlcomm As New System.Data.SqlClient.SqlCommand(strSQL, sqlConn)
                        sqlcomm.CommandTimeout = 60
                        sqlcomm.Parameters.AddRange(aspParams)
                        Using sqlAdapt As New System.Data.SqlClient.SqlDataAdapter(sqlcomm)
                            ' Fill the strongly typed data table
                            dt = New clsDtSaleDemographic()
                            sqlAdapt.Fill(dt)
                        End Using
                    End Using
                    sqlConn.Close()
                End Using
                Return dt
            Catch exThread As System.Threading.ThreadAbortException
                otiTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                otiTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataTable: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' Use this function to return single rows
    ' Get a typed datatable
    ' usage: Dim dt As New clsDbSaleDemographic.clsDtSaleDemographic
    ' dt = clsDbSaleDemographic.GetDataTable(intSaleDemographicID)
    Friend Shared Function GetDataTable(ByVal intSaleDemographicID As Integer) As clsDtSaleDemographic
        ' Single-row lookup by key: the WHERE on [SaleDemographicID] is fixed, so no parameter
        ' names need checking.
        Using otiTrace As GalneVan.modPerformance.TraceObject = New GalneVan.modPerformance.TraceObject()
            Try
                ' Get the command object
                Dim strSQL As String
                ' If no row has the given ID, the table comes back empty; callers test its row
                ' count rather than catching an error.
                strSQL = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic] WHERE [SaleDemographicID] = @SaleDemographicID"
                Using sqlConn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlcomm As New System.Data.SqlClient.SqlCommand(strSQL, sqlConn)
                        sqlcomm.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the Integer argument, so the value
                        ' is sent as an int matching the placeholder in the fixed SQL.
                        sqlcomm.Parameters.AddWithValue("@SaleDemographicID", intSaleDemographicID)
                        Using sqlAdapt As New System.Data.SqlClient.SqlDataAdapter(sqlcomm)
                            ' Fill the strongly typed data table
                            Dim dt As New clsDtSaleDemographic()
                            sqlAdapt.Fill(dt)
                            ' Returning from inside the Using blocks still disposes the adapter,
                            ' command and connection as the function exits.
                            Return dt
                        End Using
                    End Using
                    sqlConn.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                otiTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                otiTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataTable: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Sorted form of the single-ID lookup. The WHERE and the ORDER BY sit in one string, and the
    ''' ORDER BY comes last.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal intSaleDemographicID As Integer) As clsDtSaleDemographic
        Using otiTrace As GalneVan.modPerformance.TraceObject = New GalneVan.modPerformance.TraceObject()
            Try
                ' Get the command object
                Dim strSQL As String
                ' The order string is joined straight onto the fixed text, with the same (SELECT
                ' NULL) fallback when it is empty. Passing "[Age]" therefore gives "... WHERE
                ' [SaleDemographicID] = @SaleDemographicID ORDER BY [Age]".
                strSQL = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic] WHERE [SaleDemographicID] = @SaleDemographicID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using sqlConn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlcomm As New System.Data.SqlClient.SqlCommand(strSQL, sqlConn)
                        sqlcomm.CommandTimeout = 60
                        sqlcomm.Parameters.AddWithValue("@SaleDemographicID", intSaleDemographicID)
                        Using sqlAdapt As New System.Data.SqlClient.SqlDataAdapter(sqlcomm)
                            ' Fill the strongly typed data table
                            Dim dt As New clsDtSaleDemographic()
                            sqlAdapt.Fill(dt)
                            Return dt
                        End Using
                    End Using
                    sqlConn.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                otiTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                otiTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataTable: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' Use this function to return multiple rows
    ' Get a typed dataset
    ' usage: Dim ds As New clsDbSaleDemographic.clsDsSaleDemographic
    ' ds = clsDbSaleDemographic.GetDataSet()
    Friend Shared Function GetDataSet() As clsDsSaleDemographic

        ' Returns the whole table, unfiltered and unsorted, inside the typed dataset rather than
        ' as a bare table.
        Using otiTrace As GalneVan.modPerformance.TraceObject = New GalneVan.modPerformance.TraceObject()

            Try
                ' Get the command object
                Dim strSQL As String
                ' No WHERE clause and no parameters, so every row of SaleDemographic is loaded.
                strSQL = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"
                Using sqlConn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlcomm As New System.Data.SqlClient.SqlCommand(strSQL, sqlConn)
                        ' The 60-second limit matters most here, because this query reads the
                        ' whole table.
                        sqlcomm.CommandTimeout = 60
                        Using sqlAdapt As New System.Data.SqlClient.SqlDataAdapter(sqlcomm)
                            ' Fill the strongly typed data table
                            Dim ds As New clsDsSaleDemographic()
                            ' Fill with a source table name puts the rows into the dataset table
                            ' named "SaleDemographic". If the dataset has no table by that name,
                            ' Fill adds one, so the name must match the typed table for typed rows
                            ' to be filled.
                            sqlAdapt.Fill(ds, "SaleDemographic")
                            Return ds
                        End Using
                    End Using
                    sqlConn.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                otiTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                otiTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataSet: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' Use this function to return multiple rows sorted
    ' Get a typed dataset
    ' usage: Dim ds As New clsDbSaleDemographic.clsDsSaleDemographic
    ' ds = clsDbSaleDemographic.GetDataSetSort(strOrderBy)
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsSaleDemographic

        ' Same as GetDataSet() but sorted by strOrderBy, which is placed straight into the SQL. It
        ' must therefore be a valid ordering list.
        Using otiTrace As GalneVan.modPerformance.TraceObject = New GalneVan.modPerformance.TraceObject()

            ' Unfiltered read of the whole table, sorted by the given ordering list.
            Try
                ' Get the command object
                Dim strSQL As String
                ' With an empty order string the fallback applies, so GetDataSetSort("") returns
                ' the same rows as GetDataSet(), with no ordering promised.
                strSQL = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using sqlConn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlcomm As New System.Data.SqlClient.SqlCommand(strSQL, sqlConn)
                        sqlcomm.CommandTimeout = 60
                        Using sqlAdapt As New System.Data.SqlClient.SqlDataAdapter(sqlcomm)
                            ' Fill the strongly typed data table
                            Dim ds As New clsDsSaleDemographic()
                            ' Rows arrive in the sorted order and are added to the
                            ' "SaleDemographic" table in that order.
                            sqlAdapt.Fill(ds, "SaleDemographic")
                            Return ds
                        End Using
                    End Using
                    sqlConn.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                otiTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                otiTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataSet: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' Use this function to return multiple rows with a where clause
    ' Get a typed dataset
    ' usage: Dim ds As New clsDbSaleDemographic.clsDsSaleDemographic
    ' ds = clsDbSaleDemographic.GetDataSet(whereClauses)
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsSaleDemographic

        ' Dataset counterpart of GetDataTable with a parameter array: the same name check and
        ' WHERE building, but the rows land in the "SaleDemographic" table of a new typed dataset.
        Using otiTrace As GalneVan.modPerformance.TraceObject = New GalneVan.modPerformance.TraceObject()

            Try
                ' Get the command object
                Dim strSQL As String
                Dim lstrQuery As New List(Of String)
                Dim dt As clsDsSaleDemographic
                strSQL = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"
                'add params
                For Each lparam As SqlParameter In aspParams

                    ' A name without '@' throws here. The Catch below wraps that exception with
                    ' the GetDataSet prefix.
                    If lparam.ParameterName.StartsWith("@") = False THen
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lparam.ParameterName)
                    Else
                        ' For example, "@IsGroup" with value True gives "[IsGroup] = @IsGroup",
                        ' and the Boolean is bound by the AddRange below.
                        lstrQuery.Add("[" & lparam.ParameterName.Trim("@") & "] = " & lparam.ParameterName)
                    End If
                Next
                ' With an empty parameter array this function returns the full table, just like
                ' GetDataSet().
                If lstrQuery.Count > 0 Then strSQL = strSQL & " WHERE " & Join(lstrQuery.ToArray, " AND ")
                Using sqlConn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlcomm As New System.Data.SqlClient.SqlCommand(strSQL, sqlConn)
                        sqlcomm.CommandTimeout = 60
                        sqlcomm.Parameters.AddRange(aspParams)
                        Using sqlAdapt As New System.Data.SqlClient.SqlDataAdapter(sqlcomm)
                            ' Fill the strongly typed data table
                            dt = New clsDsSaleDemographic()
                            ' The named source table sends the rows to the typed "SaleDemographic"
                            ' table, as in GetDataSet().
                            sqlAdapt.Fill(dt, "SaleDemographic")
                        End Using
                    End Using
                    sqlConn.Close()
                End Using
                ' The dataset is returned only after the connection's Using block has closed and
                ' disposed it.
                Return dt
            Catch exThread As System.Threading.ThreadAbortException
                otiTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                otiTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataSet: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' Use this function to return multiple rows with a where clause
    ' Get a typed dataset
    ' usage: Dim ds As New clsDbSaleDemographic.clsDsSaleDemographic
    ' ds = clsDbSaleDemographic.GetDataSetSort(strOrderBy, whereClauses)
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsSaleDemographic

        ' Filtered and sorted dataset read. The order string comes first because the parameter
        ' array must be the last argument.
        Using otiTrace As GalneVan.modPerformance.TraceObject = New GalneVan.modPerformance.TraceObject()

            Try
                ' Get the command object
                Dim strSQL As String
                Dim lstrQuery As New List(Of String)
                Dim dt As clsDsSaleDemographic
                strSQL = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"
                'add params
                For Each lparam As SqlParameter In aspParams

                    If lparam.ParameterName.StartsWith("@") = False THen
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lparam.ParameterName)
                    Else
                        ' Conditions are built the same way as in GetDataSet with a parameter
                        ' array, one equality per parameter.
                        lstrQuery.Add("[" & lparam.ParameterName.Trim("@") & "] = " & lparam.ParameterName)
                    End If
                Next
                If lstrQuery.Count > 0 Then strSQL = strSQL & " WHERE " & Join(lstrQuery.ToArray, " AND ")
                ' ORDER BY goes after the WHERE; an empty or Nothing order string falls back to
                ' (SELECT NULL).
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using sqlConn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlcomm As New System.Data.SqlClient.SqlCommand(strSQL, sqlConn)
                        sqlcomm.CommandTimeout = 60
                        ' Only the filter values are bound as parameters; the sort columns are
                        ' already fixed in the SQL text.
                        sqlcomm.Parameters.AddRange(aspParams)
                        Using sqlAdapt As New System.Data.SqlClient.SqlDataAdapter(sqlcomm)
                            ' Fill the strongly typed data table
                            dt = New clsDsSaleDemographic()
                            sqlAdapt.Fill(dt, "SaleDemographic")
                        End Using
                    End Using
                    sqlConn.Close()
                End Using
                Return dt
            Catch exThread As System.Threading.ThreadAbortException
                otiTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                otiTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataSet: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' Use this function to return multiple rows with a where clause
    ' Get a typed dataset
    ' usage: Dim ds As New clsDbSaleDemographic.clsDsSaleDemographic
    ' ds = clsDbSaleDemographic.GetDataSetLike(whereClauses)
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsSaleDemographic

        ' Dataset counterpart of GetDataTableLike: string values are matched with LIKE and all
        ' other values with '='.
        Using otiTrace As GalneVan.modPerformance.TraceObject = New GalneVan.modPerformance.TraceObject()

            Try
                ' Get the command object
                Dim strSQL As String
                Dim lstrQuery As New List(Of String)
                Dim dt As clsDsSaleDemographic
                strSQL = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"
                'add params
                For Each lparam As SqlParameter In aspParams

                    If lparam.ParameterName.StartsWith("@") = False THen
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lparam.ParameterName)
                    Else
                        ' For example, @Gender "F%" and @SaleID 12 give "[Gender] LIKE @Gender AND
                        ' [SaleID] = @SaleID".
                        If TypeOf lparam.Value Is String Then
                            lstrQuery.Add("[" & lparam.ParameterName.Trim("@") & "] LIKE " & lparam.ParameterName)
                        Else
                            lstrQuery.Add("[" & lparam.ParameterName.Trim("@") & "] = " & lparam.ParameterName)
                        End If
                    End If
                Next
                ' If no parameters are passed, no WHERE is added and every row is loaded into the
                ' dataset.
                If lstrQuery.Count > 0 Then strSQL = strSQL & " WHERE " & Join(lstrQuery.ToArray, " AND ")
                Using sqlConn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlcomm As New System.Data.SqlClient.SqlCommand(strSQL, sqlConn)
                        sqlcomm.CommandTimeout = 60
                        sqlcomm.Parameters.AddRange(aspParams)
                        Using sqlAdapt As New System.Data.SqlClient.SqlDataAdapter(sqlcomm)
                            ' Fill the strongly typed data table
                            dt = New clsDsSaleDemographic()
                            ' Matching rows go into the dataset's "SaleDemographic" table.
                            sqlAdapt.Fill(dt, "SaleDemographic")
                        End Using
                    End Using
                    sqlConn.Close()
                End Using
                Return dt
            Catch exThread As System.Threading.ThreadAbortException
                otiTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                otiTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataSet: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' Use this function to return multiple rows with a where clause
    ' Get a typed dataset
    ' usage: Dim ds As New clsDbSaleDemographic.clsDsSaleDemographic
    ' ds = clsDbSaleDemographic.GetDataSetLikeSort(strOrderBy, whereClauses)
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As System.Data.SqlClient.SqlParameter) As clsDsSaleDemographic

        ' Combines the LIKE filtering of GetDataSetLike with the ORDER BY handling of
        ' GetDataSetSort.
        Using otiTrace As GalneVan.modPerformance.TraceObject = New GalneVan.modPerformance.TraceObject()

            Try
                ' Get the command object
                Dim strSQL As String
                Dim lstrQuery As New List(Of String)
                Dim dt As clsDsSaleDemographic
                strSQL = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"
                'add params
                For Each lparam As SqlParameter In aspParams

                    If lparam.ParameterName.StartsWith("@") = False THen
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & lparam.ParameterName)
                    Else
                        ' The operator follows the type of each value at call time, so the same
                        ' parameter name can give LIKE in one call and '=' in another.
                        If TypeOf lparam.Value Is String Then
                            lstrQuery.Add("[" & lparam.ParameterName.Trim("@") & "] LIKE " & lparam.ParameterName)
                        Else
                            lstrQuery.Add("[" & lparam.ParameterName.Trim("@") & "] = " & lparam.ParameterName)
                        End If
                    End If
                Next
                If lstrQuery.Count > 0 Then strSQL = strSQL & " WHERE " & Join(lstrQuery.ToArray, " AND ")
                ' Sorting is applied after LIKE filtering, within the same single statement.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using sqlConn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlcomm As New System.Data.SqlClient.SqlCommand(strSQL, sqlConn)
                        sqlcomm.CommandTimeout = 60
                        sqlcomm.Parameters.AddRange(aspParams)
                        Using sqlAdapt As New System.Data.SqlClient.SqlDataAdapter(sqlcomm)
                            ' Fill the strongly typed data table
                            dt = New clsDsSaleDemographic()
                            ' The sorted rows are added to the typed "SaleDemographic" table in
                            ' the order the server returns them.
                            sqlAdapt.Fill(dt, "SaleDemographic")
                        End Using
                    End Using
                    sqlConn.Close()
                End Using
                Return dt
            Catch exThread As System.Threading.ThreadAbortException
                otiTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                otiTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataSet: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ' Use this function to return a single row
    ' Get a typed dataset
    ' usage: Dim ds As New clsDbSaleDemographic.clsDsSaleDemographic
    ' ds = clsDbSaleDemographic.GetDataSet(intSaleDemographicID)
    Friend Shared Function GetDataSet(ByVal intSaleDemographicID As Integer) As clsDsSaleDemographic

        ' Single-row lookup by key that returns a typed dataset; if no row has the ID, the
        ' dataset's table is empty.
        Using otiTrace As GalneVan.modPerformance.TraceObject = New GalneVan.modPerformance.TraceObject()

            Try
                ' Get the command object
                Dim strSQL As String
                ' The key comparison is fixed in the SQL text, so only the ID value varies between
                ' calls.
                strSQL = "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic] WHERE [SaleDemographicID] = @SaleDemographicID"
                Using sqlConn As New System.Data.SqlClient.SqlConnection(g_strConnectionString)
                    sqlConn.Open()
                    Using sqlcomm As New System.Data.SqlClient.SqlCommand(strSQL, sqlConn)
                        sqlcomm.CommandTimeout = 60
                        ' The Integer argument becomes an int parameter named to match the
                        ' placeholder in the SQL text.
                        sqlcomm.Parameters.AddWithValue("@SaleDemographicID", intSaleDemographicID)
                        Using sqlAdapt As New System.Data.SqlClient.SqlDataAdapter(sqlcomm)
                            ' Fill the strongly typed data table
                            Dim ds As New clsDsSaleDemographic()
                            ' The row is added to the "SaleDemographic" table, as in the other
                            ' dataset functions.
                            sqlAdapt.Fill(ds, "SaleDemographic")
                            ' Returning here still runs every enclosing Using block, so the
                            ' connection is disposed before the caller receives the dataset.
                            Return ds
                        End Using
                    End Using
                    sqlConn.Close()
                End Using
            Catch exThread As System.Threading.ThreadAbortException
                otiTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                otiTrace.Exception(ex)
                Throw New ApplicationException("clsDbSaleDemographic.GetDataSet: Error retrieving data from table ""SaleDemographic"": " & ex.Message, ex)
            End Try
        End Using
    End Function


#End Region

End Class

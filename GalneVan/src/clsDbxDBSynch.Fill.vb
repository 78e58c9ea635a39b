Partial Public NotInheritable Class clsDbxDBSynch

    ''' <summary>
    ''' Fill a sorted data set with all records in the xDBSynch table with a WHERE clause.
    ''' </summary>
    ''' <param name="strOrderBy">
    ''' String containing the ORDER BY column names to be used in the query. 
    ''' e.g "[DBSynchSiteName]" or "[DBSynchSiteName], [DBSynchURL]"
    ''' </param>
    ''' <param name="scConnection">SqlConnection to use for the query.</param>
    ''' <param name="stTransaction">Ambient SqlTransaction to use for the query.</param>
    ''' <param name="aspParams">List of SqlParameter objects to be used in the WHERE clause of the query.</param>
    ''' <returns>A data set holding the matching records</returns>
    Friend Shared Function GetDataSetSort _
    (ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, _
    ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDsxDBSynch
        ' Runs on the caller's connection and transaction. Each parameter becomes a condition
        ' of the form "[Column] = @Column", and the conditions are joined with AND. strOrderBy
        ' is then appended verbatim. With no parameters every row comes back, sorted.
        Using objTrace As New TraceObject
            Try
                Dim sql As String
                Dim slpParam As SqlClient.SqlParameter
                Dim lstrWhereClause As New List(Of String)

                ' Every method here selects the same six columns, so the typed "xDBSynch"
                ' table gets the same shape whichever overload fills it.
                sql = _
                "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " & _
                "FROM [xDBSynch]"

                ' Add in the params
                For Each slpParam In aspParams

                    ' The column name is taken from the parameter name, so the name must be
                    ' "@" followed by the exact column name. Trim strips every '@' at either
                    ' end, so "@DBSynchIsActive" gives [DBSynchIsActive] = @DBSynchIsActive. A
                    ' name that matches no column fails in SQL Server with an invalid column
                    ' error.
                    If Not slpParam.ParameterName.StartsWith("@") Then
                        ' The general Catch below catches this throw too, so callers receive
                        ' it wrapped in a second ApplicationException with the table prefix.
                        ' Nothing has been sent to the server at this point.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & slpParam.ParameterName)
                    End If

                    ' Add the where clause for this parameter
                    lstrWhereClause.Add("[" & slpParam.ParameterName.Trim("@"c) & "] = " & slpParam.ParameterName)
                Next

                ' Put the WHERE clause in
                If lstrWhereClause.Count > 0 Then sql &= " WHERE " & Join(lstrWhereClause.ToArray, " AND ")

                ' Put the order by cluase in
                sql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' The command joins stTransaction. If the connection has a pending
                ' transaction, this must be that transaction, or execution raises
                ' InvalidOperationException.
                Using sqlComm As New SqlClient.SqlCommand(sql, scConnection, stTransaction)
                    ' Sixty seconds, twice the SqlCommand default of thirty.
                    sqlComm.CommandTimeout = 60
                    ' The names in the SQL text and in this collection match because both come
                    ' from ParameterName. A SqlParameter can belong to only one parameter
                    ' collection at a time, so each call needs parameter objects not already
                    ' added to another command.
                    sqlComm.Parameters.AddRange(aspParams)

                    ' If the connection is closed, Fill opens it and closes it again
                    ' afterwards. A connection that is already open is left open.
                    Using sda As New SqlClient.SqlDataAdapter(sqlComm)
                        Dim ds As New clsDsxDBSynch

                        ' The name "xDBSynch" maps the rows onto the typed table of that name.
                        ' Any other name would add a separate untyped table to the data set.
                        sda.Fill(ds, "xDBSynch")

                        ' The data set is not inside a Using block, so it outlives the adapter
                        ' and command. VB returns the value assigned to the function name when
                        ' End Function is reached.
                        GetDataSetSort = ds
                    End Using

                End Using

            Catch eThread As Threading.ThreadAbortException
                ' This clause has to stay above the general Catch. VB takes the first matching
                ' clause, and the general one would turn a thread abort into an
                ' ApplicationException.
                objTrace.Exception(eThread)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                ' The original exception is kept as InnerException and its message is
                ' appended. Example: "...from table "xDBSynch": Invalid column name 'X'."
                Throw New ApplicationException("clsDbxDBSynch.GetDataSet: " _
                & "Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Fill a data set with all records in the xDBSynch table that are 'like' the parameters given.
    ''' </summary>
    ''' <param name="scConnection">SqlConnection to use for the query.</param>
    ''' <param name="stTransaction">Ambient SqlTransaction to use for the query. Not mandatory, can be Nothing.</param>
    ''' <param name="aspParams">List of SqlParameter objects to be used in the WHERE clause of the query.</param>
    ''' <returns>A data set holding the matching records</returns> 
    Friend Shared Function GetDataSetLike _
    (ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, _
    ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDsxDBSynch
        ' String-valued parameters match with LIKE and all others with =, joined by AND. There
        ' is no ORDER BY, so row order is whatever SQL Server returns.
        Using objTrace As New TraceObject
            Try
                Dim sql As String
                Dim slpParam As SqlClient.SqlParameter
                Dim lstrWhereClause As New List(Of String)
                sql = _
                "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " & _
                "FROM [xDBSynch]"

                ' If Nothing is passed as the whole array, rather than no arguments at all,
                ' this loop throws NullReferenceException. It arrives wrapped like any other
                ' failure.
                For Each slpParam In aspParams
                    If Not slpParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & slpParam.ParameterName)
                    End If
                    'Add the where clause for this parameter
                    If TypeOf slpParam.Value Is String Then
                        ' LIKE only does pattern matching when the value contains wildcards.
                        ' "North%" finds every name starting with North, while "North" alone
                        ' finds exact matches. Any % or _ in a value also acts as a wildcard.
                        lstrWhereClause.Add("[" & slpParam.ParameterName.Trim("@"c) & "] LIKE " & slpParam.ParameterName)
                    Else
                        ' Guid, Boolean and other non-string values compare with =. A DBNull
                        ' value is not a String either, so it lands here. With SQL Server's
                        ' default ANSI_NULLS setting, = never matches NULL, so that condition
                        ' returns no rows.
                        lstrWhereClause.Add("[" & slpParam.ParameterName.Trim("@"c) & "] = " & slpParam.ParameterName)
                    End If
                Next

                ' Example: @DBSynchSiteName = "North%" and @DBSynchIsActive = True give WHERE
                ' [DBSynchSiteName] LIKE @DBSynchSiteName AND [DBSynchIsActive] =
                ' @DBSynchIsActive.
                If lstrWhereClause.Count > 0 Then sql &= " WHERE " & Join(lstrWhereClause.ToArray, " AND ")

                Using sqlComm As New SqlClient.SqlCommand(sql, scConnection, stTransaction)
                    sqlComm.CommandTimeout = 60
                    sqlComm.Parameters.AddRange(aspParams)
                    Using sda As New SqlClient.SqlDataAdapter(sqlComm)
                        Dim ds As New clsDsxDBSynch
                        sda.Fill(ds, "xDBSynch")
                        GetDataSetLike = ds
                    End Using
                End Using
            Catch eThread As Threading.ThreadAbortException
                objTrace.Exception(eThread)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataSet: " _
                            & "Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Fill a sorted, data set with all records in the xDBSynch table that are 'like' the parameters given.
    ''' </summary>
    ''' <param name="strOrderBy">
    ''' String containing the ORDER BY column names to be used in the query. 
    ''' e.g "[DBSynchSiteName]" or "[DBSynchSiteName], [DBSynchURL]"
    ''' </param>
    ''' <param name="scConnection">SqlConnection to use for the query.</param>
    ''' <param name="stTransaction">Ambient SqlTransaction to use for the query. Not mandatory, can be Nothing.</param>
    ''' <param name="aspParams">List of SqlParameter objects to be used in the WHERE clause of the query.</param>
    ''' <returns>A data set holding the matching records</returns> 
    Friend Shared Function GetDataSetLikeSort _
    (ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, _
    ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDsxDBSynch
        ' Same matching rules as GetDataSetLike, with strOrderBy appended after the WHERE
        ' clause. No parameters gives all rows in that order.
        Using objTrace As New TraceObject
            Try
                Dim sql As String
                Dim slpParam As SqlClient.SqlParameter
                Dim lstrWhereClause As New List(Of String)
                sql = _
                 "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " & _
                 "FROM [xDBSynch]"


                For Each slpParam In aspParams
                    If Not slpParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & slpParam.ParameterName)
                    End If
                    'Add the where clause for this parameter
                    If TypeOf slpParam.Value Is String Then
                        ' Only values of type String get LIKE, so the caller controls partial
                        ' matching through the wildcards it puts in the value.
                        lstrWhereClause.Add("[" & slpParam.ParameterName.Trim("@"c) & "] LIKE " & slpParam.ParameterName)
                    Else
                        ' A parameter typed as a string column but holding DBNull still takes
                        ' this branch, because the test looks at the value and not at
                        ' SqlDbType.
                        lstrWhereClause.Add("[" & slpParam.ParameterName.Trim("@"c) & "] = " & slpParam.ParameterName)
                    End If
                Next

                ' With no parameters no WHERE is added, and the ORDER BY follows FROM
                ' directly.
                If lstrWhereClause.Count > 0 Then sql &= " WHERE " & Join(lstrWhereClause.ToArray, " AND ")
                ' Put the order by cluase in
                sql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using sqlComm As New SqlClient.SqlCommand(sql, scConnection, stTransaction)
                    sqlComm.CommandTimeout = 60
                    sqlComm.Parameters.AddRange(aspParams)
                    Using sda As New SqlClient.SqlDataAdapter(sqlComm)
                        Dim ds As New clsDsxDBSynch
                        sda.Fill(ds, "xDBSynch")
                        GetDataSetLikeSort = ds
                    End Using
                End Using
            Catch eThread As Threading.ThreadAbortException
                objTrace.Exception(eThread)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataSet: " _
                            & "Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Fill a data set with the record in the xDBSynch table with the given ID.
    ''' </summary>
    ''' <param name="scConnection">SqlConnection to use for the query.</param>
    ''' <param name="stTransaction">Ambient SqlTransaction to use for the query. Not mandatory, can be Nothing.</param>
    ''' <param name="guidDBSynchID">ID of the record to retrieve.</param>
    ''' <returns>A data set holding the matching record</returns>
    Friend Shared Function GetDataSet _
        (ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, _
         ByVal guidDBSynchID As Guid) As clsDsxDBSynch
        ' An unknown ID gives an empty table, not an error. Each stored record with that ID is
        ' returned as one row.
        Using objTrace As New TraceObject
            Try
                Dim sql As String
                sql = _
                    "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " & _
                    "FROM [xDBSynch] " & _
                    "WHERE [DBSynchID] = @DBSynchID"

                Using sqlComm As New SqlClient.SqlCommand(sql, scConnection, stTransaction)
                    sqlComm.CommandTimeout = 60
                    ' AddWithValue infers uniqueidentifier from the Guid, matching the type of
                    ' [DBSynchID] comparisons.
                    sqlComm.Parameters.AddWithValue("@DBSynchID", guidDBSynchID)

                    Using sda As New SqlClient.SqlDataAdapter(sqlComm)
                        Dim ds As New clsDsxDBSynch

                        sda.Fill(ds, "xDBSynch")

                        GetDataSet = ds
                    End Using

                End Using

            Catch eThread As Threading.ThreadAbortException
                objTrace.Exception(eThread)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetDataSet: " _
                    & "Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Get the record with the given ID from the xDBSynch table.
    ''' </summary>
    ''' <param name="scConnection">SqlConnection to use for the query.</param>
    ''' <param name="stTransaction">Ambient SqlTransaction to use for the query. Not mandatory, can be Nothing.</param>
    ''' <param name="guidDBSynchID">ID of the record to retrieve.</param>
    ''' <returns>A data set holding the matching record</returns>
    Friend Shared Function GetRecord _
    (ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, _
     ByVal guidDBSynchID As Guid) As clsDsxDBSynch

        ' Same query and result as GetDataSet by ID. Only the prefix of the error message
        ' differs.
        Using objTrace As New TraceObject
            Try

                Dim sql As String
                sql = _
                "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " & _
                "FROM [xDBSynch] " & _
                "WHERE [DBSynchID] = @DBSynchID"

                Using sqlComm As New SqlClient.SqlCommand(sql, scConnection, stTransaction)
                    sqlComm.CommandTimeout = 60
                    sqlComm.Parameters.AddWithValue("@DBSynchID", guidDBSynchID)

                    Using sda As New SqlClient.SqlDataAdapter(sqlComm)
                        Dim ds As New clsDsxDBSynch

                        sda.Fill(ds, "xDBSynch")

                        GetRecord = ds
                    End Using

                End Using

            Catch eThread As Threading.ThreadAbortException
                objTrace.Exception(eThread)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetRecord: " _
                    & "Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Get records from the xDBSynch table with a WHERE clause.
    ''' </summary>
    ''' <param name="scConnection">SqlConnection to use for the query.</param>
    ''' <param name="stTransaction">Ambient SqlTransaction to use for the query.</param>
    ''' <param name="aspParams">List of SqlParameter objects to be used in the WHERE clause of the query.</param>
    ''' <returns>A data set holding the matching records</returns>
    Friend Shared Function GetRecord _
    (ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, _
     ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDsxDBSynch

        ' Equality only. String values are compared with =, so they match whole values and any
        ' % or _ is taken literally. No ORDER BY is applied.
        Using objTrace As New TraceObject
            Try
                Dim sql As String
                Dim slpParam As SqlClient.SqlParameter
                Dim lstrWhereClause As New List(Of String)

                sql = _
                "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " & _
                "FROM [xDBSynch]"

                ' Add in the params
                For Each slpParam In aspParams

                    ' This check runs before any SQL is built, so a bad name stops the call
                    ' before the query runs.
                    If Not slpParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & slpParam.ParameterName)
                    End If

                    ' Add the where clause for this parameter
                    lstrWhereClause.Add("[" & slpParam.ParameterName.Trim("@"c) & "] = " & slpParam.ParameterName)
                Next

                ' Put the WHERE clause in
                If lstrWhereClause.Count > 0 Then sql &= " WHERE " & Join(lstrWhereClause.ToArray, " AND ")

                Using sqlComm As New SqlClient.SqlCommand(sql, scConnection, stTransaction)
                    sqlComm.CommandTimeout = 60
                    ' Parameters go in unchanged, so their SqlDbType, size and value are
                    ' exactly what the caller set.
                    sqlComm.Parameters.AddRange(aspParams)

                    Using sda As New SqlClient.SqlDataAdapter(sqlComm)
                        Dim ds As New clsDsxDBSynch

                        sda.Fill(ds, "xDBSynch")

                        GetRecord = ds
                    End Using

                End Using

            Catch eThread As Threading.ThreadAbortException
                objTrace.Exception(eThread)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetRecord: " _
                & "Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Get records from the xDBSynch table with a 'LIKE' WHERE clause.
    ''' </summary>
    ''' <param name="scConnection">SqlConnection to use for the query.</param>
    ''' <param name="stTransaction">Ambient SqlTransaction to use for the query. Not mandatory, can be Nothing.</param>
    ''' <param name="aspParams">List of SqlParameter objects to be used in the WHERE clause of the query.</param>
    ''' <returns>A data set holding the matching records</returns>
    Friend Shared Function GetRecordLike _
    (ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, _
     ByVal ParamArray aspParams As SqlClient.SqlParameter()) As clsDsxDBSynch
        ' Same query rules as GetDataSetLike, with the GetRecord prefix in error messages.
        Using objTrace As New TraceObject
            Try
                Dim sql As String
                Dim slpParam As SqlClient.SqlParameter
                Dim lstrWhereClause As New List(Of String)
                sql = _
                "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " & _
                "FROM [xDBSynch]"

                For Each slpParam In aspParams
                    If Not slpParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & slpParam.ParameterName)
                    End If
                    'Add the where clause for this parameter
                    If TypeOf slpParam.Value Is String Then
                        ' A string parameter without wildcards still goes through LIKE. It
                        ' then matches like =, apart from how trailing spaces are treated.
                        lstrWhereClause.Add("[" & slpParam.ParameterName.Trim("@"c) & "] LIKE " & slpParam.ParameterName)
                    Else
                        lstrWhereClause.Add("[" & slpParam.ParameterName.Trim("@"c) & "] = " & slpParam.ParameterName)
                    End If
                Next

                If lstrWhereClause.Count > 0 Then sql &= " WHERE " & Join(lstrWhereClause.ToArray, " AND ")

                Using sqlComm As New SqlClient.SqlCommand(sql, scConnection, stTransaction)
                    sqlComm.CommandTimeout = 60
                    sqlComm.Parameters.AddRange(aspParams)
                    Using sda As New SqlClient.SqlDataAdapter(sqlComm)
                        Dim ds As New clsDsxDBSynch
                        sda.Fill(ds, "xDBSynch")
                        GetRecordLike = ds
                    End Using
                End Using
            Catch eThread As Threading.ThreadAbortException
                objTrace.Exception(eThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.GetRecord: " _
                            & "Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Fill a data set with all records in the xDBSynch table.
    ''' </summary>
    ''' <param name="dsDataSet">Data set to fill.</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
        ' Opens its own connection from modGlobals.g_strConnectionString and uses no
        ' transaction, so it cannot take part in a transaction the caller holds. All rows are
        ' read, in no set order.
        Using objTrace As New TraceObject
            Try
                Dim sql As String
                sql = _
                "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " & _
                "FROM [xDBSynch]"

                Using cn As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
                    ' The Using block closes the connection even when Fill throws, so no
                    ' connection is left open on failure.
                    cn.Open()

                    Using sqlComm As New SqlClient.SqlCommand(sql, cn)
                        sqlComm.CommandTimeout = 60
                        Using sda As New SqlClient.SqlDataAdapter(sqlComm)
                            ' Rows are added to the caller's data set. If its xDBSynch table
                            ' already holds rows and has a primary key, matching rows are
                            ' refreshed rather than duplicated. Otherwise they are appended.
                            sda.Fill(dsDataSet, "xDBSynch")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch eThread As Threading.ThreadAbortException
                objTrace.Exception(eThread)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.Fill: " _
                & "Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Fill a sorted data set with all records in the xDBSynch table.
    ''' </summary>
    ''' <param name="dsDataSet">Data set to fill.</param>
    ''' <param name="strOrderBy">
    ''' String containing the ORDER BY column names to be used in the query. 
    ''' e.g "[DBSynchSiteName]" or "[DBSynchSiteName], [DBSynchURL]"
    ''' </param>
    Friend Overloads Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)

        ' All rows, with strOrderBy placed directly after FROM. There is no WHERE, so any
        ' column list valid for this table works, as in the examples above.
        Using objTrace As New TraceObject

            Try
                Dim sql As String
                sql = _
                "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " & _
                "FROM [xDBSynch] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Separate connection, so the read runs outside any transaction the caller has
                ' open.
                Using cn As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
                    cn.Open()

                    Using sqlComm As New SqlClient.SqlCommand(sql, cn)
                        sqlComm.CommandTimeout = 60
                        Using sda As New SqlClient.SqlDataAdapter(sqlComm)
                            sda.Fill(dsDataSet, "xDBSynch")
                        End Using
                    End Using
                    cn.Close()
                End Using

            Catch eThread As Threading.ThreadAbortException
                objTrace.Exception(eThread)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.Fill: " _
                & "Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fill a data set with all records in the xDBSynch table with a WHERE clause.
    ''' </summary>
    ''' <param name="dsDataSet">Data set to fill.</param>
    ''' <param name="aspParams">List of SqlParameter objects to be used in the WHERE clause of the query.</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams As SqlClient.SqlParameter())

        ' Same equality WHERE building as GetRecord, but on a new connection from
        ' modGlobals.g_strConnectionString and into the caller's data set.
        Using objTrace As New TraceObject
            Try
                Dim sql As String
                Dim slpParam As SqlClient.SqlParameter
                Dim lstrWhereClause As New List(Of String)

                sql = _
                "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " & _
                "FROM [xDBSynch]"

                ' Add in the params
                For Each slpParam In aspParams

                    ' The name must start with '@' because it is used both as the placeholder
                    ' in the SQL and, trimmed, as the column name.
                    If Not slpParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & slpParam.ParameterName)
                    End If

                    ' Add the where clause for this parameter
                    lstrWhereClause.Add("[" & slpParam.ParameterName.Trim("@"c) & "] = " & slpParam.ParameterName)
                Next

                ' Put the WHERE clause in
                If lstrWhereClause.Count > 0 Then sql &= " WHERE " & Join(lstrWhereClause.ToArray, " AND ")

                Using cn As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
                    cn.Open()

                    Using sqlComm As New SqlClient.SqlCommand(sql, cn)
                        sqlComm.CommandTimeout = 60
                        ' Each SqlParameter can belong to one collection only, so parameter
                        ' objects already added to another command cannot be passed here.
                        sqlComm.Parameters.AddRange(aspParams)

                        Using sda As New SqlClient.SqlDataAdapter(sqlComm)
                            ' Rows are merged into any rows the caller's xDBSynch table
                            ' already holds, so filling twice without clearing can leave rows
                            ' from both calls.
                            sda.Fill(dsDataSet, "xDBSynch")
                        End Using
                    End Using

                    cn.Close()
                End Using

            Catch eThread As Threading.ThreadAbortException
                objTrace.Exception(eThread)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.Fill: " _
                & "Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fill a sorted data set with all records in the xDBSynch table with a WHERE clause.
    ''' </summary>
    ''' <param name="dsDataSet">Data set to fill.</param>
    ''' <param name="strOrderBy">
    ''' String containing the ORDER BY column names to be used in the query. 
    ''' e.g "[DBSynchSiteName]" or "[DBSynchSiteName], [DBSynchURL]"
    ''' </param>
    ''' <param name="aspParams">List of SqlParameter objects to be used in the WHERE clause of the query.</param>
    Friend Overloads Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
                                         ByVal ParamArray aspParams As SqlClient.SqlParameter())

        ' Equality conditions joined by AND, then ORDER BY strOrderBy, on its own connection.
        ' No parameters gives every row in the given order.
        Using objTrace As New TraceObject

            Try
                Dim sql As String
                Dim slpParam As SqlClient.SqlParameter
                Dim lstrWhereClause As New List(Of String)

                sql = _
                "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " & _
                "FROM [xDBSynch]"

                ' Add in the params
                For Each slpParam In aspParams

                    If Not slpParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & slpParam.ParameterName)
                    End If

                    ' Add the where clause for this parameter
                    lstrWhereClause.Add("[" & slpParam.ParameterName.Trim("@"c) & "] = " & slpParam.ParameterName)
                Next

                ' Put the WHERE clause in
                If lstrWhereClause.Count > 0 Then sql &= " WHERE " & Join(lstrWhereClause.ToArray, " AND ")

                ' Put the order by cluase in
                sql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cn As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
                    cn.Open()

                    Using sqlComm As New SqlClient.SqlCommand(sql, cn)
                        sqlComm.CommandTimeout = 60
                        sqlComm.Parameters.AddRange(aspParams)

                        Using sda As New SqlClient.SqlDataAdapter(sqlComm)
                            sda.Fill(dsDataSet, "xDBSynch")
                        End Using
                    End Using

                    cn.Close()
                End Using

            Catch eThread As Threading.ThreadAbortException
                objTrace.Exception(eThread)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.Fill: " _
                & "Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fill a data set with all records in the xDBSynch table that are 'like' a WHERE clause.
    ''' </summary>
    ''' <param name="dsDataSet">Data set to fill.</param>
    ''' <param name="aspParams">List of SqlParameter objects to be used in the WHERE clause of the query.</param>
    Friend Overloads Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams As SqlClient.SqlParameter())

        ' LIKE for String values and = for everything else, on its own connection, with no
        ' ORDER BY.
        Using objTrace As New TraceObject
            Try
                Dim sql As String
                Dim slpParam As SqlClient.SqlParameter
                Dim lstrWhereClause As New List(Of String)

                sql = _
                "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " & _
                "FROM [xDBSynch]"

                ' Add in the params
                For Each slpParam In aspParams

                    If Not slpParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & slpParam.ParameterName)
                    End If

                    ' Add the where clause for this parameter
                    If TypeOf slpParam.Value Is String Then
                        ' Example: "@DBSynchURL" with value "%.local%" becomes [DBSynchURL]
                        ' LIKE @DBSynchURL and matches any URL containing ".local".
                        lstrWhereClause.Add("[" & slpParam.ParameterName.Trim("@"c) & "] LIKE " & slpParam.ParameterName)
                    Else
                        ' Non-string values, including DBNull, compare with = here.
                        lstrWhereClause.Add("[" & slpParam.ParameterName.Trim("@"c) & "] = " & slpParam.ParameterName)
                    End If

                Next

                ' Put the WHERE clause in
                If lstrWhereClause.Count > 0 Then sql &= " WHERE " & Join(lstrWhereClause.ToArray, " AND ")

                Using cn As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
                    cn.Open()

                    Using sqlComm As New SqlClient.SqlCommand(sql, cn)
                        sqlComm.CommandTimeout = 60
                        sqlComm.Parameters.AddRange(aspParams)

                        Using sda As New SqlClient.SqlDataAdapter(sqlComm)
                            sda.Fill(dsDataSet, "xDBSynch")
                        End Using
                    End Using

                    cn.Close()
                End Using

            Catch eThread As Threading.ThreadAbortException
                objTrace.Exception(eThread)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.Fill: " _
                & "Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try

        End Using

    End Sub

    ''' <summary>
    ''' Fill a data data set with all records in the xDBSynch table that are 'like' the where clause and sorted.
    ''' </summary>
    ''' <param name="dsDataSet">Data set to fill.</param>
    ''' <param name="strOrderBy">
    ''' String containing the ORDER BY column names to be used in the query. 
    ''' e.g "[DBSynchSiteName]" or "[DBSynchSiteName], [DBSynchURL]"
    ''' </param>
    ''' <param name="aspParams">List of SqlParameter objects to be used in the WHERE clause of the query.</param>
    Friend Overloads Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String,
                                             ByVal ParamArray aspParams As SqlClient.SqlParameter())
        ' LIKE and = rules as in FillLike, then strOrderBy. The sort goes after the WHERE
        ' clause, which SQL Server requires.
        Using objTrace As New TraceObject
            Try
                Dim sql As String
                Dim slpParam As SqlClient.SqlParameter
                Dim lstrWhereClause As New List(Of String)
                sql = _
                "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " & _
                "FROM [xDBSynch]"

                ' Add in the params
                For Each slpParam In aspParams
                    If Not slpParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & slpParam.ParameterName)
                    End If
                    ' Add the where clause for this parameter
                    If TypeOf slpParam.Value Is String Then
                        lstrWhereClause.Add("[" & slpParam.ParameterName.Trim("@"c) & "] LIKE " & slpParam.ParameterName)
                    Else
                        lstrWhereClause.Add("[" & slpParam.ParameterName.Trim("@"c) & "] = " & slpParam.ParameterName)
                    End If
                Next
                ' Put the WHERE clause in
                If lstrWhereClause.Count > 0 Then sql &= " WHERE " & Join(lstrWhereClause.ToArray, " AND ")
                ' Put the order by cluase in
                sql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cn As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
                    cn.Open()
                    Using sqlComm As New SqlClient.SqlCommand(sql, cn)
                        sqlComm.CommandTimeout = 60
                        sqlComm.Parameters.AddRange(aspParams)
                        Using sda As New SqlClient.SqlDataAdapter(sqlComm)
                            sda.Fill(dsDataSet, "xDBSynch")
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch eThread As Threading.ThreadAbortException
                objTrace.Exception(eThread)
                Throw

            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.Fill: " _
                & "Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fill a data data set with the record in the xDBSynch table with the given ID.
    ''' </summary>
    ''' <param name="dsDataSet">Data set to fill.</param>
    ''' <param name="guidDBSynchID">ID of the record to retrieve.</param>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal guidDBSynchID As Guid)
        ' Looks up one ID on its own connection and adds any match to the caller's data set.
        ' An unknown ID adds nothing and raises no error.
        Using objTrace As New TraceObject
            Try
                Dim sql As String
                sql = _
                "SELECT [DBSynchID], [DBSynchSiteName], [DBSynchURL], [DBSynchIsClient], [DBSynchIsActive], [DBSynchPassword] " & _
                "FROM [xDBSynch] " & _
                "WHERE [DBSynchID] = @DBSynchID"
                Using cn As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
                    cn.Open()
                    Using sqlComm As New SqlClient.SqlCommand(sql, cn)
                        sqlComm.CommandTimeout = 60
                        ' The Guid is sent as a typed parameter, so the ID never becomes part
                        ' of the SQL text.
                        sqlComm.Parameters.AddWithValue("@DBSynchID", guidDBSynchID)
                        Using sda As New SqlClient.SqlDataAdapter(sqlComm)
                            sda.Fill(dsDataSet, "xDBSynch")
                        End Using
                    End Using
                    cn.Close()
                End Using
            Catch eThread As Threading.ThreadAbortException
                objTrace.Exception(eThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbxDBSynch.Fill: " _
                    & "Error retrieving data from table ""xDBSynch"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
End Class

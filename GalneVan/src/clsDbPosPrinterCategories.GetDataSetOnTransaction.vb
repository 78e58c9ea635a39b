' Reads rows of the PosPrinterCategories table into a new typed data table or typed data set,
' using a connection and transaction the caller supplies. Each method starts from a SELECT of the
' three columns. It may add a WHERE clause, built either from the primary key or from caller
' SqlParameters whose names, without the '@', serve as column names. It may then add an ORDER BY
' clause that must first pass IsValidPosPrinterCategoriesOrderBy, and finally fills the result
' through a SqlDataAdapter. The "Like" variants compare string-valued parameters with LIKE and all
' other values with '='. Every method runs inside a performance trace object, reports failures to
' it, and rethrows them wrapped in an ApplicationException, except thread aborts, which are
' rethrown unchanged.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbPosPrinterCategories

#Region "Order By Validation"

    ''' <summary>Checks that an order by clause only names columns of this table with an optional sort direction.</summary>
    Private Shared Function IsValidPosPrinterCategoriesOrderBy(strOrderBy As String) As Boolean
        ' Null, empty or blank input is rejected, so every Sort method throws instead of sending a
        ' bare ORDER BY with nothing after it; there is no unsorted fallback.
        If String.IsNullOrWhiteSpace(strOrderBy) Then Return False
        ' Each comma-separated term is checked on its own. A trailing comma leaves an empty last
        ' term, which the pattern rejects because a column name is required, so "CategoryID,"
        ' fails.
        For Each strTerm As String In strOrderBy.Split(","c)
            ' A term passes only if it has an optional table prefix, one of the three column names
            ' with optional brackets, and an optional ASC or DESC. Case is ignored and surrounding
            ' whitespace is allowed. For example, " [PosPrinterCategories].PosPrinterID desc"
            ' passes, while "CategoryID + 1" or "2" fails.
            If Not Regex.IsMatch(strTerm, "^\s*(\[?PosPrinterCategories\]?\.)?\[?(PosPrinterCategoryID|PosPrinterID|CategoryID)\]?(\s+(ASC|DESC))?\s*$", RegexOptions.IgnoreCase) Then
                ' One failing term rejects the whole clause; no part of it is accepted.
                Return False
            End If
        Next
        ' Reached only when every term matched, so callers append the string unchanged after ORDER
        ' BY.
        Return True
    End Function

#End Region

#Region "Get Data Table"

    ''' <summary>Gets a data table (comparing values with pattern match).</summary>
    Friend Shared Function GetDataTableLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDtPosPrinterCategories
        ' The trace object spans the whole call. End Using disposes it whether the method returns
        ' or throws, and each Catch reports the exception to it before rethrowing.
        Using tmSql As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try
                '
                'Create SQL statement and add necessary parameters based on inputs
                '
                Dim astrWhereClauses As New List(Of String)
                ' The fixed column list matches the three columns the order-by check accepts; any
                ' WHERE clause is appended to this base text.
                Dim strSql As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"
                Dim spParam As SqlParameter
                For Each spParam In aspParams
                    ' The '@' is required because the same name serves as the SQL placeholder and,
                    ' once stripped, as the bracketed column name. This throw is inside the Try,
                    ' so the general Catch below rewraps it with the retrieval-error prefix before
                    ' it reaches the caller.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' String values get LIKE, so '%' and '_' inside the value act as wildcards;
                    ' for example, Value "ab%" matches any text starting with "ab". Any other
                    ' value, including a Guid, Nothing or DBNull, gets '='.
                    If TypeOf spParam.Value Is String Then
                        ' Trim strips every leading and trailing '@', so "@PosPrinterID" yields
                        ' "[PosPrinterID] LIKE @PosPrinterID".
                        astrWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' With no parameters, no WHERE clause is added and every row of the table is
                ' returned.
                If astrWhereClauses.Count > 0 Then
                    ' All conditions are joined with AND. For example, parameters @PosPrinterID (a
                    ' Guid) and @CategoryID (a Guid) give " WHERE [PosPrinterID] = @PosPrinterID
                    ' AND [CategoryID] = @CategoryID".
                    strSql &= " WHERE " & Join(astrWhereClauses.ToArray(), " AND ")
                End If

                '
                'Execute the command
                '
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    ' CommandTimeout is in seconds, so a query running past one minute fails and
                    ' surfaces through the general Catch as an ApplicationException.
                    scCommand.CommandTimeout = 60
                    ' The caller's own SqlParameter objects are attached here and supply the
                    ' values for the placeholders built above. A SqlParameter that another
                    ' command's collection already holds makes AddRange throw.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        ' A new typed table is created on every call, so results never build up
                        ' across calls.
                        Dim dtTable As New clsDtPosPrinterCategories()
                        ' If the connection is closed, Fill opens it and closes it again
                        ' afterwards. If the connection has a pending local transaction, the
                        ' command must carry that transaction, which is why stTransaction goes to
                        ' the SqlCommand constructor.
                        sdaAdapter.Fill(dtTable)
                        ' Returning from inside the Using blocks still disposes the adapter and
                        ' command; the filled table holds detached data and stays usable
                        ' afterwards.
                        Return dtTable
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' Thread aborts are reported but rethrown unwrapped, so callers see the original
                ' ThreadAbortException; this Catch must stay ahead of the general one, or the
                ' general one would wrap it.
                tmSql.Exception(ex)
                Throw
            Catch ex As Exception
                tmSql.Exception(ex)
                ' Any other failure, including the parameter-name check above, is wrapped with the
                ' table name, and the original is kept as the inner exception. All four
                ' table-returning methods use the same "GetDataTable" prefix.
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataTable: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>Gets a data table (comparing values with pattern match) with sorted data.</summary>
    Friend Shared Function GetDataTableLikeSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDtPosPrinterCategories
        ' Builds the same filter as GetDataTableLike, then appends a validated ORDER BY before
        ' running the query.
        Using tmSql As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try
                '
                'Create SQL statement and add necessary parameters based on inputs
                '
                Dim astrWhereClauses As New List(Of String)
                Dim strSql As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"
                Dim spParam As SqlParameter
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Same LIKE-or-equals choice as the unsorted Like variant, so sorting never
                    ' changes which rows match.
                    If TypeOf spParam.Value Is String Then
                        astrWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrWhereClauses.Count > 0 Then
                    strSql &= " WHERE " & Join(astrWhereClauses.ToArray(), " AND ")
                End If

                '
                'Add the order by clause (validated column names only)
                '
                If Not IsValidPosPrinterCategoriesOrderBy(strOrderBy) Then
                    ' The order-by check runs after the filter is built but before anything is
                    ' sent to the server, so a bad clause fails without a database round trip.
                    Throw New ApplicationException("Invalid order by clause: " & strOrderBy)
                End If
                ' The validated text is appended verbatim; for example, "CategoryID DESC" gives
                ' "... WHERE [PosPrinterID] = @PosPrinterID ORDER BY CategoryID DESC". ORDER BY
                ' must follow WHERE, so this step has to come after the filter.
                strSql &= " ORDER BY " & strOrderBy

                '
                'Execute the command
                '
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' Parameters are attached once the SQL text is final; SqlClient matches text
                    ' placeholders by name, so their array order does not matter.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        Dim dtTable As New clsDtPosPrinterCategories()
                        sdaAdapter.Fill(dtTable)
                        Return dtTable
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                tmSql.Exception(ex)
                Throw
            Catch ex As Exception
                tmSql.Exception(ex)
                ' Sort failures, including the invalid order-by throw, carry the same
                ' "GetDataTable" prefix as the unsorted methods.
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataTable: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>Gets a data table filtered by primary key(s).</summary>
    Friend Shared Function GetDataTable(scConnection As SqlConnection, stTransaction As SqlTransaction, guidPosPrinterCategoryID As Guid) As clsDtPosPrinterCategories
        ' Filters on the primary key column alone. A key that is not in the table yields an empty
        ' table rather than an error.
        Using tmSql As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try
                '
                'Create SQL statement and add necessary parameters based on inputs 
                '
                Dim strSql As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories] WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID"

                '
                'Execute the command
                '
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type uniqueidentifier from the Guid argument, so
                    ' no explicit type is set.
                    scCommand.Parameters.AddWithValue("@PosPrinterCategoryID", guidPosPrinterCategoryID)

                    Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        Dim dtTable As New clsDtPosPrinterCategories()
                        ' When no row has the key, the table is left empty; callers must test the
                        ' row count to detect "not found".
                        sdaAdapter.Fill(dtTable)
                        Return dtTable
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                tmSql.Exception(ex)
                Throw
            Catch ex As Exception
                tmSql.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataTable: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>Gets a data table filtered by primary key(s) with sorted data.</summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, guidPosPrinterCategoryID As Guid) As clsDtPosPrinterCategories
        ' Key-filtered read that also applies a validated ORDER BY.
        Using tmSql As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try
                '
                'Create SQL statement and add necessary parameters based on inputs 
                '
                If Not IsValidPosPrinterCategoriesOrderBy(strOrderBy) Then
                    ' In this method validation comes before any SQL is built, unlike the
                    ' parameter-based Sort methods; in both cases the general Catch rewraps the
                    ' throw.
                    Throw New ApplicationException("Invalid order by clause: " & strOrderBy)
                End If
                ' The ORDER BY only orders the rows that pass the key condition; the clause is
                ' appended after WHERE.
                Dim strSql As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories] WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID ORDER BY " & strOrderBy

                '
                'Execute the command
                '
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The key is passed the same way as in GetDataTable, so both methods select
                    ' the same rows.
                    scCommand.Parameters.AddWithValue("@PosPrinterCategoryID", guidPosPrinterCategoryID)

                    Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        Dim dtTable As New clsDtPosPrinterCategories()
                        sdaAdapter.Fill(dtTable)
                        Return dtTable
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                tmSql.Exception(ex)
                Throw
            Catch ex As Exception
                tmSql.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataTable: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

#Region "Get Data Set"

    ''' <summary>Gets the entire data set.</summary>
    Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDsPosPrinterCategories
        ' Unfiltered read: every row of the table is loaded, so the cost grows with the table's
        ' size.
        Using tmSql As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try
                '
                'Create SQL statement and add necessary parameters based on inputs  
                '
                Dim strSql As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"

                '
                'Execute the command
                '
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    ' Same one-minute limit as the table methods; a full scan of a large table is
                    ' the most likely to reach it.
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        Dim dsCommandSet As New clsDsPosPrinterCategories()
                        ' Passing a source table name puts the rows into the data set table called
                        ' PosPrinterCategories. That name must match the typed data set's table
                        ' for its typed members to see the rows; otherwise Fill adds a separate
                        ' table under that name.
                        sdaAdapter.Fill(dsCommandSet, "PosPrinterCategories")
                        Return dsCommandSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' Same abort handling as above: report it, then rethrow the original exception.
                tmSql.Exception(ex)
                Throw
            Catch ex As Exception
                tmSql.Exception(ex)
                ' Data set methods use the "GetDataSet" prefix in their wrapped messages, so the
                ' method name in a failure message tells which group failed.
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataSet: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>Gets the entire data set with sorted data.</summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction) As clsDsPosPrinterCategories
        Using tmSql As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try
                '
                'Create SQL statement and add necessary parameters based on inputs  
                '
                If Not IsValidPosPrinterCategoriesOrderBy(strOrderBy) Then
                    ' A null or blank strOrderBy throws here, so callers wanting no sort must call
                    ' GetDataSet instead.
                    Throw New ApplicationException("Invalid order by clause: " & strOrderBy)
                End If
                ' For example, strOrderBy "PosPrinterID, CategoryID DESC" gives "... FROM
                ' [PosPrinterCategories] ORDER BY PosPrinterID, CategoryID DESC".
                Dim strSql As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories] ORDER BY " & strOrderBy

                '
                'Execute the command
                '
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        Dim dsCommandSet As New clsDsPosPrinterCategories()
                        sdaAdapter.Fill(dsCommandSet, "PosPrinterCategories")
                        Return dsCommandSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                tmSql.Exception(ex)
                Throw
            Catch ex As Exception
                tmSql.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataSet: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>Gets the entire data set filtered by data selectors.</summary>
    Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDsPosPrinterCategories
        ' Exact-match variant: unlike the Like methods, every parameter, strings included, becomes
        ' an '=' condition.
        Using tmSql As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try
                '
                'Create SQL statement and add necessary parameters based on inputs 
                '
                Dim astrWhereClauses As New List(Of String)
                Dim strSql As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"
                Dim spParam As SqlParameter
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The column name is taken directly from the parameter name, so a name that is
                    ' not a column of this table fails at the server and is reported through the
                    ' general Catch.
                    astrWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If astrWhereClauses.Count > 0 Then
                    strSql &= " WHERE " & Join(astrWhereClauses.ToArray(), " AND ")
                End If

                '
                'Execute the command
                '
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The values travel as parameters, so only the names, not the values, become
                    ' part of the SQL text.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        Dim dsCommandSet As New clsDsPosPrinterCategories()
                        sdaAdapter.Fill(dsCommandSet, "PosPrinterCategories")
                        Return dsCommandSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                tmSql.Exception(ex)
                Throw
            Catch ex As Exception
                tmSql.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataSet: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>Gets the entire data set filtered by data selectors with sorted data.</summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDsPosPrinterCategories
        Using tmSql As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try
                '
                'Create SQL statement and add necessary parameters based on inputs 
                '
                Dim astrWhereClauses As New List(Of String)
                Dim strSql As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"
                Dim spParam As SqlParameter
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Equality only, as in GetDataSet with parameters; string values containing
                    ' '%' are compared literally.
                    astrWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If astrWhereClauses.Count > 0 Then
                    strSql &= " WHERE " & Join(astrWhereClauses.ToArray(), " AND ")
                End If

                '
                'Add the order by clause (validated column names only)
                '
                If Not IsValidPosPrinterCategoriesOrderBy(strOrderBy) Then
                    Throw New ApplicationException("Invalid order by clause: " & strOrderBy)
                End If
                ' Appended after the optional WHERE clause; with no parameters, the result is the
                ' whole table in the requested order.
                strSql &= " ORDER BY " & strOrderBy

                '
                'Execute the command
                '
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' Attached after the order-by check, so an invalid clause throws before the
                    ' caller's parameters are added to any command.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        Dim dsCommandSet As New clsDsPosPrinterCategories()
                        sdaAdapter.Fill(dsCommandSet, "PosPrinterCategories")
                        Return dsCommandSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                tmSql.Exception(ex)
                Throw
            Catch ex As Exception
                tmSql.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataSet: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>Gets the entire data set filtered by data selectors (comparing values with pattern match).</summary>
    Friend Shared Function GetDataSetLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDsPosPrinterCategories
        Using tmSql As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try
                '
                'Create SQL statement and add necessary parameters based on inputs 
                '
                Dim astrWhereClauses As New List(Of String)
                Dim strSql As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"
                Dim spParam As SqlParameter
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' A string such as "A%" matches by prefix here, while the same parameter
                    ' passed to GetDataSet matches only that exact text.
                    If TypeOf spParam.Value Is String Then
                        astrWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrWhereClauses.Count > 0 Then
                    strSql &= " WHERE " & Join(astrWhereClauses.ToArray(), " AND ")
                End If

                '
                'Execute the command
                '
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        Dim dsCommandSet As New clsDsPosPrinterCategories()
                        sdaAdapter.Fill(dsCommandSet, "PosPrinterCategories")
                        ' The result goes into the same named table as the exact-match data set
                        ' methods, so callers can swap between them without changing how they read
                        ' it.
                        Return dsCommandSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                tmSql.Exception(ex)
                Throw
            Catch ex As Exception
                tmSql.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataSet: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>Gets the entire data set filtered by data selectors (comparing values with pattern match) with sorted data.</summary>
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDsPosPrinterCategories
        Using tmSql As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try
                '
                'Create SQL statement and add necessary parameters based on inputs 
                '
                Dim astrWhereClauses As New List(Of String)
                Dim strSql As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"
                Dim spParam As SqlParameter
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' String parameters become LIKE conditions, and each other value becomes an
                    ' '=' condition.
                    If TypeOf spParam.Value Is String Then
                        astrWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrWhereClauses.Count > 0 Then
                    strSql &= " WHERE " & Join(astrWhereClauses.ToArray(), " AND ")
                End If

                '
                'Add the order by clause (validated column names only)
                '
                If Not IsValidPosPrinterCategoriesOrderBy(strOrderBy) Then
                    Throw New ApplicationException("Invalid order by clause: " & strOrderBy)
                End If
                ' The order-by text is validated only for column names and direction; the LIKE
                ' conditions above are unaffected by it.
                strSql &= " ORDER BY " & strOrderBy

                '
                'Execute the command
                '
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        Dim dsCommandSet As New clsDsPosPrinterCategories()
                        sdaAdapter.Fill(dsCommandSet, "PosPrinterCategories")
                        Return dsCommandSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                tmSql.Exception(ex)
                Throw
            Catch ex As Exception
                tmSql.Exception(ex)
                ' Failures here, including the invalid order-by throw, use the "GetDataSet" prefix
                ' like the other data set methods.
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataSet: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>Gets the entire data set filtered by primary key(s).</summary>
    Friend Shared Function GetDataSet(scConnection As SqlConnection, stTransaction As SqlTransaction, guidPosPrinterCategoryID As Guid) As clsDsPosPrinterCategories
        ' Runs the same query as GetRecord with a key and fills the same named table, so both
        ' return the same rows.
        Using tmSql As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try
                '
                'Create SQL statement and add necessary parameters based on inputs 
                '
                Dim strSql As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories] WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID"

                '
                'Execute the command
                '
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' Parameter name and placeholder must match exactly, or the server reports an
                    ' undeclared variable.
                    scCommand.Parameters.AddWithValue("@PosPrinterCategoryID", guidPosPrinterCategoryID)

                    Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        Dim dsCommandSet As New clsDsPosPrinterCategories()
                        sdaAdapter.Fill(dsCommandSet, "PosPrinterCategories")
                        Return dsCommandSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                tmSql.Exception(ex)
                Throw
            Catch ex As Exception
                tmSql.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetDataSet: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

#Region "Get Record"

    ''' <summary>Gets one record filtered by primary key(s).</summary>
    Friend Shared Function GetRecord(scConnection As SqlConnection, stTransaction As SqlTransaction, guidPosPrinterCategoryID As Guid) As clsDsPosPrinterCategories
        ' No row-count check is made; the caller gets whatever rows the key condition returns, and
        ' none when the key is absent.
        Using tmSql As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try
                '
                'Create SQL statement and add necessary parameters based on inputs 
                '
                Dim strSql As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories] WHERE [PosPrinterCategoryID] = @PosPrinterCategoryID"

                '
                'Execute the command
                '
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@PosPrinterCategoryID", guidPosPrinterCategoryID)

                    Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        Dim dsCommandSet As New clsDsPosPrinterCategories()
                        sdaAdapter.Fill(dsCommandSet, "PosPrinterCategories")
                        ' The rows come back inside a data set rather than as a single row, so
                        ' callers must read the PosPrinterCategories table and check its row
                        ' count.
                        Return dsCommandSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                tmSql.Exception(ex)
                Throw
            Catch ex As Exception
                tmSql.Exception(ex)
                ' Record methods use the "GetRecord" prefix in their wrapped messages.
                Throw New ApplicationException("clsDbPosPrinterCategories.GetRecord: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>Gets one record filtered by data selectors.</summary>
    Friend Shared Function GetRecord(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDsPosPrinterCategories
        ' Returns every row matching all the parameters, not only the first; with no parameters,
        ' that is the whole table.
        Using tmSql As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try
                '
                'Create SQL statement and add necessary parameters based on inputs 
                '
                Dim astrWhereClauses As New List(Of String)
                Dim strSql As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"
                Dim spParam As SqlParameter
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' Each parameter adds an equality condition on the column it names, and these
                    ' are ANDed below.
                    astrWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If astrWhereClauses.Count > 0 Then
                    strSql &= " WHERE " & Join(astrWhereClauses.ToArray(), " AND ")
                End If

                '
                'Execute the command
                '
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The parameter values are bound here; only names reached the SQL text above.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        Dim dsCommandSet As New clsDsPosPrinterCategories()
                        sdaAdapter.Fill(dsCommandSet, "PosPrinterCategories")
                        Return dsCommandSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                tmSql.Exception(ex)
                Throw
            Catch ex As Exception
                tmSql.Exception(ex)
                Throw New ApplicationException("clsDbPosPrinterCategories.GetRecord: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>Gets one record filtered by data selectors (comparing values with pattern match).</summary>
    Friend Shared Function GetRecordLike(scConnection As SqlConnection, stTransaction As SqlTransaction, ParamArray aspParams As SqlParameter()) As clsDsPosPrinterCategories
        ' The LIKE form of GetRecord; string patterns can match many rows, and all of them are
        ' returned.
        Using tmSql As modPerformance.TraceObject = New modPerformance.TraceObject()
            Try
                '
                'Create SQL statement and add necessary parameters based on inputs 
                '
                Dim astrWhereClauses As New List(Of String)
                Dim strSql As String = "SELECT [PosPrinterCategoryID], [PosPrinterID], [CategoryID] FROM [PosPrinterCategories]"
                Dim spParam As SqlParameter
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' The type of Value decides the operator. A Guid passed as text is a String
                    ' and so gets LIKE, while the same key passed as a Guid gets '='.
                    If TypeOf spParam.Value Is String Then
                        astrWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrWhereClauses.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrWhereClauses.Count > 0 Then
                    strSql &= " WHERE " & Join(astrWhereClauses.ToArray(), " AND ")
                End If

                '
                'Execute the command
                '
                Using scCommand As SqlCommand = New SqlCommand(strSql, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As SqlDataAdapter = New SqlDataAdapter(scCommand)
                        Dim dsCommandSet As New clsDsPosPrinterCategories()
                        sdaAdapter.Fill(dsCommandSet, "PosPrinterCategories")
                        ' The result is filled into the same named table as the other data set and
                        ' record methods.
                        Return dsCommandSet
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                tmSql.Exception(ex)
                Throw
            Catch ex As Exception
                tmSql.Exception(ex)
                ' Failures are wrapped with the "GetRecord" prefix, the same as the exact-match
                ' record methods.
                Throw New ApplicationException("clsDbPosPrinterCategories.GetRecord: Error retrieving data from table ""PosPrinterCategories"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

End Class

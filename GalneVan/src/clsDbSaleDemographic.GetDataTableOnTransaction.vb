' Reads rows of the SaleDemographic table through a caller-supplied SqlConnection and
' SqlTransaction and returns them as one typed row, a typed DataTable or a typed DataSet. Every
' method selects the same five columns. It may add a WHERE clause built from SqlParameter names,
' an ORDER BY taken from a caller string, or both, and then runs the query through a
' SqlDataAdapter with a 60-second timeout. Filter methods turn each parameter name, minus its '@',
' into a bracketed column name and join the conditions with AND. The Like variants use LIKE for
' string values. A TraceObject scopes each call and records failures before they are rethrown.
#Region " Option Statements "

Option Explicit On
Option Strict On
Option Infer Off

#End Region

Partial Public NotInheritable Class clsDbSaleDemographic

#Region " Methods "

#Region " Data Fetch "

#Region " Data Fetch (To DataRow) "

        Friend Shared Function GetDataRowLike(
            ByVal scConnection As SqlClient.SqlConnection,
            ByVal stTransaction As SqlClient.SqlTransaction,
            ByVal ParamArray aspParams As SqlClient.SqlParameter()
        ) As clsDrSaleDemographic

            ' The trace object spans the whole call, including the Return, and receives any
            ' exception before it leaves the method.
            Using objTrace As New TraceObject

                ' This stays Nothing unless Fill yields at least one row, which is how a caller
                ' tells that no row was found.
                Dim drFound As clsDrSaleDemographic = Nothing

                Try
                    Dim strSQL As String
                    Dim lstWhere As New List(Of String)
                    Dim pmParam As SqlClient.SqlParameter

                    strSQL = _
                        "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"

                    ' Example: parameters @SaleID = 7 and @Gender = "M%" produce the conditions
                    ' [SaleID] = @SaleID and [Gender] LIKE @Gender, in the order they were passed.
                    For Each pmParam In aspParams

                        ' This check runs inside the Try, so a name without '@' reaches the caller
                        ' wrapped by the general Catch below, not as the bare exception thrown
                        ' here.
                        If Not pmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pmParam.ParameterName)

                        ' The choice depends on the runtime type of Value, not on SqlDbType. A
                        ' Value of Nothing or DBNull is not a String, so it takes the equality
                        ' branch.
                        If TypeOf pmParam.Value Is String Then
                            ' Trim strips '@' from both ends of the name, so "@Age" becomes the
                            ' column [Age]. Each parameter name therefore has to match a column of
                            ' the table.
                            lstWhere.Add("[" & pmParam.ParameterName.Trim("@"c) & "] LIKE " & pmParam.ParameterName)
                        Else
                            lstWhere.Add("[" & pmParam.ParameterName.Trim("@"c) & "] = " & pmParam.ParameterName)
                        End If

                    Next

                    ' With an empty ParamArray the list stays empty and no WHERE is added, so the
                    ' query reads the entire table.
                    If lstWhere.Count > 0 Then

                        ' Join places " AND " between the conditions, so a row is returned only if
                        ' it satisfies every parameter.
                        strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                    End If

                    ' stTransaction must belong to scConnection, or be Nothing when no transaction
                    ' is pending on it. ADO.NET will not run a command whose transaction does not
                    ' match its connection's.
                    Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                        ' The timeout is in seconds. Every query in this class uses the same 60.
                        cmCommand.CommandTimeout = 60
                        ' The caller's SqlParameter objects are attached as they are, so their
                        ' names are exactly the placeholders written into the WHERE text above.
                        cmCommand.Parameters.AddRange(aspParams)

                        Using adAdapter As New SqlClient.SqlDataAdapter(cmCommand)

                            Using dtSaleDemographic As New clsDtSaleDemographic

                                ' Fill opens a closed connection and closes it again afterwards. A
                                ' connection that is already open, as it is under a transaction,
                                ' is left open.
                                adAdapter.Fill(dtSaleDemographic)

                                ' Only the first row is kept. Any further matches are read into
                                ' the table but not returned.
                                If dtSaleDemographic.Rows.Count > 0 Then
                                    ' The cast relies on the typed table producing
                                    ' clsDrSaleDemographic rows.
                                    drFound = DirectCast(dtSaleDemographic.Rows(0), clsDrSaleDemographic)
                                End If

                            End Using

                        End Using

                    End Using

                Catch eThreadAbort As Threading.ThreadAbortException

                    ' Thread aborts are logged and rethrown unchanged, keeping their exception
                    ' type instead of being wrapped like other errors.
                    objTrace.Exception(eThreadAbort)
                    Throw

                Catch e As Exception

                    objTrace.Exception(e)
                    ' All other failures, including the '@' check above, are wrapped in an
                    ' ApplicationException. Its message adds the table name, and the original
                    ' exception is kept as InnerException.
                    Throw New System.ApplicationException("clsDbSaleDemographic.GetDataRow: Error retrieving data from table ""SaleDemographic"": " & e.Message, e)

                End Try

                ' This line is reached only when no exception escaped, because both Catch blocks
                ' rethrow.
                Return drFound

            End Using

        End Function

        ''' <summary>
        ''' Looks up a row by its SaleDemographicID and returns Nothing when that ID is not present.
        ''' Unlike the ParamArray overloads, the WHERE text is fixed, so only the integer value
        ''' reaches the command.
        ''' </summary>
        Friend Shared Function GetDataRow(
            ByVal scConnection As SqlClient.SqlConnection,
            ByVal stTransaction As SqlClient.SqlTransaction,
            ByVal intSaleDemographicID As Integer
        ) As clsDrSaleDemographic

            Using objTrace As New TraceObject

                Dim drFound As clsDrSaleDemographic = Nothing

                Try
                    Dim strSQL As String

                    ' The @SaleDemographicID placeholder here must match the name given to
                    ' AddWithValue below. If they differ, SQL Server reports an undeclared
                    ' variable.
                    strSQL = _
                        "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]" & _
                            " WHERE [SaleDemographicID] = @SaleDemographicID"

                    Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                        cmCommand.CommandTimeout = 60
                        ' AddWithValue infers an Int parameter type from the Integer argument.
                        cmCommand.Parameters.AddWithValue("@SaleDemographicID", intSaleDemographicID)

                        Using adAdapter As New SqlClient.SqlDataAdapter(cmCommand)

                            Using dtSaleDemographic As New clsDtSaleDemographic

                                adAdapter.Fill(dtSaleDemographic)

                                ' If several rows carried the same ID, only the first would be
                                ' returned.
                                If dtSaleDemographic.Rows.Count > 0 Then
                                    drFound = DirectCast(dtSaleDemographic.Rows(0), clsDrSaleDemographic)
                                End If

                            End Using

                        End Using

                    End Using

                Catch eThreadAbort As Threading.ThreadAbortException

                    objTrace.Exception(eThreadAbort)
                    Throw

                Catch e As Exception

                    objTrace.Exception(e)
                    Throw New System.ApplicationException("clsDbSaleDemographic.GetDataRow: Error retrieving data from table ""SaleDemographic"": " & e.Message, e)

                End Try

                ' drFound is either Nothing or a row from the filled table; the method never
                ' returns a partially built row.
                Return drFound

            End Using

        End Function

#End Region

#Region " Data Fetch (To DataTable) "

#Region " All records "

        ''' <summary>
        ''' Reads every row of the table, with no filter or ordering, into a new typed table. When
        ''' the table has no rows, the result is an empty table, not Nothing.
        ''' </summary>
        Friend Shared Function GetDataTable(
            ByVal scConnection As SqlClient.SqlConnection,
            ByVal stTransaction As SqlClient.SqlTransaction
        ) As clsDtSaleDemographic

            Using objTrace As New TraceObject

                ' This is declared without a value and assigned just before Fill. Every Catch
                ' rethrows, so Return never sees it unassigned.
                Dim dtFound As clsDtSaleDemographic

                Try
                    Dim strSQL As String

                    strSQL = _
                        "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"

                    Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                        cmCommand.CommandTimeout = 60

                        Using adAdapter As New SqlClient.SqlDataAdapter(cmCommand)

                            ' The table is created inside the adapter's Using block but is not
                            ' disposed there, because it is handed back to the caller.
                            dtFound = New clsDtSaleDemographic

                            ' Rows arrive in whatever order SQL Server returns them, since this
                            ' query has no ORDER BY.
                            adAdapter.Fill(dtFound)

                        End Using

                    End Using

                Catch eThreadAbort As Threading.ThreadAbortException

                    objTrace.Exception(eThreadAbort)
                    Throw

                Catch e As Exception

                    objTrace.Exception(e)
                    Throw New System.ApplicationException("clsDbSaleDemographic.GetDataTable: Error retrieving data from table ""SaleDemographic"": " & e.Message, e)

                End Try

                Return dtFound

            End Using

        End Function

#Region "Data Get - Sort (Order By Custom string)"

        ''' <summary>
        ''' Works like the unfiltered GetDataTable but orders the rows by the caller's string. When
        ''' strOrderBy is Nothing or empty, ORDER BY (SELECT NULL) is used instead, which keeps the
        ''' ORDER BY syntax valid without imposing any particular order.
        ''' </summary>
        Friend Shared Function GetDataTableSort(
            ByVal strOrderBy As String,
            ByVal scConnection As SqlClient.SqlConnection,
            ByVal stTransaction As SqlClient.SqlTransaction
        ) As clsDtSaleDemographic

            Using objTrace As New TraceObject

                Dim dtFound As clsDtSaleDemographic

                Try
                    Dim strSQL As String

                    ' strOrderBy is appended verbatim, so it must be a valid ORDER BY list such as
                    ' "[Age] DESC".
                    strSQL = _
                        "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]" & _
                             " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                    Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                        cmCommand.CommandTimeout = 60

                        Using adAdapter As New SqlClient.SqlDataAdapter(cmCommand)

                            dtFound = New clsDtSaleDemographic

                            ' Rows are added in the order the server returns them, so the table's
                            ' row order follows strOrderBy.
                            adAdapter.Fill(dtFound)

                        End Using

                    End Using

                Catch eThreadAbort As Threading.ThreadAbortException

                    objTrace.Exception(eThreadAbort)
                    Throw

                Catch e As Exception

                    objTrace.Exception(e)
                    Throw New System.ApplicationException("clsDbSaleDemographic.GetDataTable: Error retrieving data from table ""SaleDemographic"": " & e.Message, e)

                End Try

                Return dtFound

            End Using

        End Function
#End Region


        Friend Shared Function GetDataTable(
            ByVal scConnection As SqlClient.SqlConnection,
            ByVal stTransaction As SqlClient.SqlTransaction,
            ByVal ParamArray aspParams As SqlClient.SqlParameter()
        ) As clsDtSaleDemographic

            Using objTrace As New TraceObject

                Dim dtFound As clsDtSaleDemographic

                Try
                    Dim strSQL As String
                    Dim lstWhere As New List(Of String)
                    Dim pmParam As SqlClient.SqlParameter

                    strSQL = _
                        "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"

                    For Each pmParam In aspParams

                        ' Without this check, a parameter named "Age" would produce "[Age] = Age",
                        ' which compares the column with itself instead of with the parameter.
                        If Not pmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pmParam.ParameterName)

                        ' A string value here needs an exact match, so "M%" matches only the
                        ' literal text M%, not values starting with M.
                        lstWhere.Add("[" & pmParam.ParameterName.Trim("@"c) & "] = " & pmParam.ParameterName)

                    Next

                    If lstWhere.Count > 0 Then

                        strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                    End If

                    Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                        cmCommand.CommandTimeout = 60
                        ' The parameters are added after the SQL text is complete. Their order in
                        ' the collection does not matter, because SQL Server binds them by name.
                        cmCommand.Parameters.AddRange(aspParams)

                        Using adAdapter As New SqlClient.SqlDataAdapter(cmCommand)

                            dtFound = New clsDtSaleDemographic

                            ' A filter that matches nothing still returns a table with zero rows.
                            adAdapter.Fill(dtFound)

                        End Using

                    End Using

                Catch eThreadAbort As Threading.ThreadAbortException

                    objTrace.Exception(eThreadAbort)
                    Throw

                Catch e As Exception

                    objTrace.Exception(e)
                    Throw New System.ApplicationException("clsDbSaleDemographic.GetDataTable: Error retrieving data from table ""SaleDemographic"": " & e.Message, e)

                End Try

                Return dtFound

            End Using

        End Function
#Region "Data Get - Sort (Order By Custom string)"

        Friend Shared Function GetDataTableSort(
            ByVal strOrderBy As String,
            ByVal scConnection As SqlClient.SqlConnection,
            ByVal stTransaction As SqlClient.SqlTransaction,
            ByVal ParamArray aspParams As SqlClient.SqlParameter()
        ) As clsDtSaleDemographic

            Using objTrace As New TraceObject

                Dim dtFound As clsDtSaleDemographic

                Try
                    Dim strSQL As String
                    Dim lstWhere As New List(Of String)
                    Dim pmParam As SqlClient.SqlParameter

                    strSQL = _
                        "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"

                    For Each pmParam In aspParams

                        ' A failure here happens before any SQL is sent, and it still reaches the
                        ' caller wrapped by the general Catch.
                        If Not pmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pmParam.ParameterName)

                        lstWhere.Add("[" & pmParam.ParameterName.Trim("@"c) & "] = " & pmParam.ParameterName)

                    Next

                    If lstWhere.Count > 0 Then

                        ' With no parameters this is skipped, and the ORDER BY below attaches
                        ' directly to the FROM clause.
                        strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                    End If

                    ' ORDER BY must follow WHERE, so it is appended after the filter clauses.
                    strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                    Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                        cmCommand.CommandTimeout = 60
                        ' Only the filter values are sent as parameters; the ordering text travels
                        ' inside the SQL string itself.
                        cmCommand.Parameters.AddRange(aspParams)

                        Using adAdapter As New SqlClient.SqlDataAdapter(cmCommand)

                            dtFound = New clsDtSaleDemographic

                            ' The table receives the rows already sorted by the server.
                            adAdapter.Fill(dtFound)

                        End Using

                    End Using

                Catch eThreadAbort As Threading.ThreadAbortException

                    objTrace.Exception(eThreadAbort)
                    Throw

                Catch e As Exception

                    objTrace.Exception(e)
                    Throw New System.ApplicationException("clsDbSaleDemographic.GetDataTable: Error retrieving data from table ""SaleDemographic"": " & e.Message, e)

                End Try

                Return dtFound

            End Using

        End Function
#End Region

        ''' <summary>
        ''' Table counterpart of GetDataRowLike. It returns every matching row instead of only the
        ''' first, with LIKE for string values and = for everything else.
        ''' </summary>
        Friend Shared Function GetDataTableLike(
            ByVal scConnection As SqlClient.SqlConnection,
            ByVal stTransaction As SqlClient.SqlTransaction,
            ByVal ParamArray aspParams As SqlClient.SqlParameter()
        ) As clsDtSaleDemographic

            Using objTrace As New TraceObject

                Dim dtFound As clsDtSaleDemographic

                Try
                    Dim strSQL As String
                    Dim lstWhere As New List(Of String)
                    Dim pmParam As SqlClient.SqlParameter

                    strSQL = _
                        "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"

                    For Each pmParam In aspParams

                        ' The prefix check comes before the LIKE-or-equals choice, so a bad name
                        ' is rejected whatever type its value has.
                        If Not pmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pmParam.ParameterName)


                        ' A string value sent with a non-string SqlDbType still gets LIKE, because
                        ' only the .NET type of Value is inspected.
                        If TypeOf pmParam.Value Is String Then
                            lstWhere.Add("[" & pmParam.ParameterName.Trim("@"c) & "] LIKE " & pmParam.ParameterName)
                        Else
                            lstWhere.Add("[" & pmParam.ParameterName.Trim("@"c) & "] = " & pmParam.ParameterName)
                        End If

                    Next

                    If lstWhere.Count > 0 Then

                        ' Example: @Gender = "F%" and @Age = 30 yield "WHERE [Gender] LIKE @Gender
                        ' AND [Age] = @Age".
                        strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                    End If

                    Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                        cmCommand.CommandTimeout = 60
                        ' The same parameter objects that chose LIKE or = above are the ones bound
                        ' here, so their values match the operators in the text.
                        cmCommand.Parameters.AddRange(aspParams)

                        Using adAdapter As New SqlClient.SqlDataAdapter(cmCommand)

                            dtFound = New clsDtSaleDemographic

                            ' Returns zero rows, not Nothing, when no pattern matches.
                            adAdapter.Fill(dtFound)

                        End Using

                    End Using

                Catch eThreadAbort As Threading.ThreadAbortException

                    objTrace.Exception(eThreadAbort)
                    Throw

                Catch e As Exception

                    objTrace.Exception(e)
                    Throw New System.ApplicationException("clsDbSaleDemographic.GetDataTable: Error retrieving data from table ""SaleDemographic"": " & e.Message, e)

                End Try

                Return dtFound

            End Using

        End Function
#Region "Data Get - Sort (Order By Custom string)"

        Friend Shared Function GetDataTableLikeSort(
            ByVal strOrderBy As String,
            ByVal scConnection As SqlClient.SqlConnection,
            ByVal stTransaction As SqlClient.SqlTransaction,
            ByVal ParamArray aspParams As SqlClient.SqlParameter()
        ) As clsDtSaleDemographic

            Using objTrace As New TraceObject

                Dim dtFound As clsDtSaleDemographic

                Try
                    Dim strSQL As String
                    Dim lstWhere As New List(Of String)
                    Dim pmParam As SqlClient.SqlParameter

                    strSQL = _
                        "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"

                    For Each pmParam In aspParams

                        ' This check applies to every parameter, whether it ends up compared with
                        ' LIKE or with =.
                        If Not pmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pmParam.ParameterName)


                        If TypeOf pmParam.Value Is String Then
                            ' The pattern comes only from the parameter value; the SQL text never
                            ' contains the caller's string itself.
                            lstWhere.Add("[" & pmParam.ParameterName.Trim("@"c) & "] LIKE " & pmParam.ParameterName)
                        Else
                            lstWhere.Add("[" & pmParam.ParameterName.Trim("@"c) & "] = " & pmParam.ParameterName)
                        End If

                    Next

                    If lstWhere.Count > 0 Then

                        strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                    End If

                    ' Appended after WHERE.
                    strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                    Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                        cmCommand.CommandTimeout = 60
                        ' The ordering string is already part of strSQL at this point, so only the
                        ' filter values are bound here.
                        cmCommand.Parameters.AddRange(aspParams)

                        Using adAdapter As New SqlClient.SqlDataAdapter(cmCommand)

                            dtFound = New clsDtSaleDemographic

                            ' The rows come back filtered by the patterns and sorted as strOrderBy
                            ' asks.
                            adAdapter.Fill(dtFound)

                        End Using

                    End Using

                Catch eThreadAbort As Threading.ThreadAbortException

                    objTrace.Exception(eThreadAbort)
                    Throw

                Catch e As Exception

                    objTrace.Exception(e)
                    Throw New System.ApplicationException("clsDbSaleDemographic.GetDataTable: Error retrieving data from table ""SaleDemographic"": " & e.Message, e)

                End Try

                Return dtFound

            End Using

        End Function
#End Region


#End Region

#Region " Using single Primary key field "

        ' Fetch record into new DataTable using the specified parameters.
        Friend Shared Function GetDataTable(
            ByVal scConnection As SqlClient.SqlConnection,
            ByVal stTransaction As SqlClient.SqlTransaction,
            ByVal intSaleDemographicID As Integer
        ) As clsDtSaleDemographic

            ' Returns the row with this SaleDemographicID inside a table. Unlike GetDataRow, an
            ' absent ID gives a table with zero rows rather than Nothing.
            Using objTrace As New TraceObject

                Dim dtFound As clsDtSaleDemographic

                Try
                    Dim strSQL As String

                    strSQL = _
                        "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]" & _
                            " WHERE [SaleDemographicID] = @SaleDemographicID"

                    Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                        cmCommand.CommandTimeout = 60
                        ' The parameter name matches the fixed placeholder in strSQL above.
                        cmCommand.Parameters.AddWithValue("@SaleDemographicID", intSaleDemographicID)

                        Using adAdapter As New SqlClient.SqlDataAdapter(cmCommand)

                            dtFound = New clsDtSaleDemographic

                            ' Every row carrying the given ID is loaded, not just the first.
                            adAdapter.Fill(dtFound)

                        End Using

                    End Using

                Catch eThreadAbort As Threading.ThreadAbortException

                    objTrace.Exception(eThreadAbort)
                    Throw

                Catch e As Exception

                    objTrace.Exception(e)
                    Throw New System.ApplicationException("clsDbSaleDemographic.GetDataTable: Error retrieving data from table ""SaleDemographic"": " & e.Message, e)

                End Try

                Return dtFound

            End Using

        End Function
#Region "Data Get  - Using a Primary key Field - Sort (Order By Custom string) ==> Begin"

        ''' <summary>
        ''' Filters by SaleDemographicID and orders by strOrderBy. The concatenation writes WHERE
        ''' before ORDER BY in a single expression, which is the order SQL requires.
        ''' </summary>
        Friend Shared Function GetDataTableSort(
            ByVal strOrderBy As String,
            ByVal scConnection As SqlClient.SqlConnection,
            ByVal stTransaction As SqlClient.SqlTransaction,
            ByVal intSaleDemographicID As Integer
        ) As clsDtSaleDemographic

            Using objTrace As New TraceObject

                Dim dtFound As clsDtSaleDemographic

                Try
                    Dim strSQL As String

                    ' The (SELECT NULL) fallback is used here as in the other Sort overloads, so
                    ' an empty strOrderBy still yields a valid statement.
                    strSQL = _
                        "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]" & _
                            " WHERE [SaleDemographicID] = @SaleDemographicID" & _
                             " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                    Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                        cmCommand.CommandTimeout = 60
                        ' The ID travels as a parameter, while the ordering text is already part
                        ' of the statement.
                        cmCommand.Parameters.AddWithValue("@SaleDemographicID", intSaleDemographicID)

                        Using adAdapter As New SqlClient.SqlDataAdapter(cmCommand)

                            dtFound = New clsDtSaleDemographic

                            adAdapter.Fill(dtFound)

                        End Using

                    End Using

                Catch eThreadAbort As Threading.ThreadAbortException

                    objTrace.Exception(eThreadAbort)
                    Throw

                Catch e As Exception

                    objTrace.Exception(e)
                    Throw New System.ApplicationException("clsDbSaleDemographic.GetDataTable: Error retrieving data from table ""SaleDemographic"": " & e.Message, e)

                End Try

                Return dtFound

            End Using

        End Function
#End Region

#End Region

#End Region

#Region " Data Fetch (To DataSet) "

#Region " All Records "

        ''' <summary>
        ''' Fills a new typed DataSet with every row of the table, loading it into the DataTable
        ''' named "SaleDemographic".
        ''' </summary>
        Friend Shared Function GetDataSet(
            ByVal scConnection As SqlClient.SqlConnection,
            ByVal stTransaction As SqlClient.SqlTransaction
        ) As clsDsSaleDemographic

            Using objTrace As New TraceObject

                Dim dsFound As clsDsSaleDemographic

                Try
                    Dim strSQL As String

                    strSQL = _
                        "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"

                    Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                        cmCommand.CommandTimeout = 60

                        Using adAdapter As New SqlClient.SqlDataAdapter(cmCommand)

                            dsFound = New clsDsSaleDemographic

                            ' The name passed to Fill selects which DataTable in the set receives
                            ' the rows. If the set has no table by that name, Fill creates one.
                            adAdapter.Fill(dsFound, "SaleDemographic")

                        End Using

                    End Using

                Catch eThreadAbort As Threading.ThreadAbortException

                    objTrace.Exception(eThreadAbort)
                    Throw

                Catch e As Exception

                    objTrace.Exception(e)
                    ' This failure path matches the DataTable methods: the exception is logged,
                    ' then wrapped with the table name and kept as InnerException.
                    Throw New System.ApplicationException("clsDbSaleDemographic.GetDataSet: Error retrieving data from table ""SaleDemographic"": " & e.Message, e)

                End Try

                Return dsFound

            End Using

        End Function

#Region "Data Get - Sort (Order By Custom string)"

        ''' <summary>
        ''' DataSet version of the unfiltered sort. Nothing or an empty string for strOrderBy falls
        ''' back to ORDER BY (SELECT NULL).
        ''' </summary>
        Friend Shared Function GetDataSetSort(
            ByVal strOrderBy As String,
            ByVal scConnection As SqlClient.SqlConnection,
            ByVal stTransaction As SqlClient.SqlTransaction
        ) As clsDsSaleDemographic

            Using objTrace As New TraceObject

                Dim dsFound As clsDsSaleDemographic

                Try
                    Dim strSQL As String

                    ' strOrderBy is placed into the SQL as it is, as in the other Sort methods.
                    strSQL = _
                        "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]" & _
                             " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                    Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                        cmCommand.CommandTimeout = 60

                        Using adAdapter As New SqlClient.SqlDataAdapter(cmCommand)

                            dsFound = New clsDsSaleDemographic

                            ' Rows are loaded into the SaleDemographic table of the set in the
                            ' server's sorted order.
                            adAdapter.Fill(dsFound, "SaleDemographic")

                        End Using

                    End Using

                Catch eThreadAbort As Threading.ThreadAbortException

                    objTrace.Exception(eThreadAbort)
                    Throw

                Catch e As Exception

                    objTrace.Exception(e)
                    Throw New System.ApplicationException("clsDbSaleDemographic.GetDataSet: Error retrieving data from table ""SaleDemographic"": " & e.Message, e)

                End Try

                Return dsFound

            End Using

        End Function

#End Region

        ''' <summary>
        ''' DataSet version of the equality filter. Each parameter must equal its column, strings
        ''' included, and all the conditions are joined with AND.
        ''' </summary>
        Friend Shared Function GetDataSet(
            ByVal scConnection As SqlClient.SqlConnection,
            ByVal stTransaction As SqlClient.SqlTransaction,
            ByVal ParamArray aspParams As SqlClient.SqlParameter()
        ) As clsDsSaleDemographic

            Using objTrace As New TraceObject

                Dim dsFound As clsDsSaleDemographic

                Try
                    Dim strSQL As String
                    Dim lstWhere As New List(Of String)
                    Dim pmParam As SqlClient.SqlParameter

                    strSQL = _
                        "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"

                    For Each pmParam In aspParams

                        ' A name without '@' stops the call before the command is built.
                        If Not pmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pmParam.ParameterName)

                        lstWhere.Add("[" & pmParam.ParameterName.Trim("@"c) & "] = " & pmParam.ParameterName)

                    Next

                    If lstWhere.Count > 0 Then

                        ' With no parameters the WHERE clause is skipped, and the set receives
                        ' every row of the table.
                        strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                    End If

                    Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                        cmCommand.CommandTimeout = 60
                        cmCommand.Parameters.AddRange(aspParams)

                        Using adAdapter As New SqlClient.SqlDataAdapter(cmCommand)

                            dsFound = New clsDsSaleDemographic

                            ' Filtered rows go into the "SaleDemographic" table of the new set.
                            adAdapter.Fill(dsFound, "SaleDemographic")

                        End Using

                    End Using

                Catch eThreadAbort As Threading.ThreadAbortException

                    objTrace.Exception(eThreadAbort)
                    Throw

                Catch e As Exception

                    objTrace.Exception(e)
                    Throw New System.ApplicationException("clsDbSaleDemographic.GetDataSet: Error retrieving data from table ""SaleDemographic"": " & e.Message, e)

                End Try

                Return dsFound

            End Using

        End Function
#Region "Data Get - Sort (Order By Custom string)"

        Friend Shared Function GetDataSetSort(
            ByVal strOrderBy As String,
            ByVal scConnection As SqlClient.SqlConnection,
            ByVal stTransaction As SqlClient.SqlTransaction,
            ByVal ParamArray aspParams As SqlClient.SqlParameter()
        ) As clsDsSaleDemographic

            Using objTrace As New TraceObject

                Dim dsFound As clsDsSaleDemographic

                Try
                    Dim strSQL As String
                    Dim lstWhere As New List(Of String)
                    Dim pmParam As SqlClient.SqlParameter

                    strSQL = _
                        "SELECT [SaleDemographicID], [SaleID], [IsGroup], [Gender], [Age] FROM [SaleDemographic]"

                    For Each pmParam In aspParams

                        ' The '@' rule is checked per parameter, so one bad name rejects the whole
                        ' call.
                        If Not pmParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & pmParam.ParameterName)

                        lstWhere.Add("[" & pmParam.ParameterName.Trim("@"c) & "] = " & pmParam.ParameterName)

                    Next

                    If lstWhere.Count > 0 Then

                        strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")

                    End If

                    ' Must come after the WHERE clause.
                    strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                    Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                        cmCommand.CommandTimeout = 60
                        ' The caller's parameters are bound unchanged after the WHERE and ORDER BY
                        ' text is final.
                        cmCommand.Parameters.AddRange(aspParams)

                        Using adAdapter As New SqlClient.SqlDataAdapter(cmCommand)

                            dsFound = New clsDsSaleDemographic

                            ' The set's "SaleDemographic" table receives the filtered rows in
                            ' sorted order.
                            adAdapter.Fill(dsFound, "SaleDemographic")

                        End Using

                    End Using

                Catch eThreadAbort As Threading.ThreadAbortException

                    objTrace.Exception(eThreadAbort)
                    Throw

                Catch e As Exception

                    objTrace.Exception(e)
                    ' The original exception stays reachable as InnerException, so callers can
                    ' still inspect SqlException details.
                    Throw New System.ApplicationException("clsDbSaleDemographic.GetDataSet: Error retrieving data from table ""SaleDemographic"": " & e.Message, e)

                End Try

                ' Returned only after a successful Fill, because both Catch blocks rethrow.
                Return dsFound

            End Using

        End Function
#End Region

#End Region

#End Region

#End Region

#End Region

End Class

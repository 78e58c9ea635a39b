' Reads rows of the PosTillCounts table, with optional filtering and sorting, into either a new
' typed clsDsPosTillCounts or a DataSet the caller supplies. The GetDataSet, GetRecord and
' GetDataSetLike families run on the caller's connection and transaction and return a fresh
' dataset. The Fill family opens and closes its own connection from g_strConnectionString and adds
' rows to the caller's dataset. Filters arrive as SqlParameter objects whose names also serve as
' column names, and each becomes one condition joined with AND. Sort text must pass CheckedOrderBy
' before it is appended to the SQL, and each query method wraps failures in ApplicationException
' after reporting them to a TraceObject.
Partial Public NotInheritable Class clsDbPosTillCounts

#Region "SELECT Methods"
    ''' <summary>
    ''' Returns every row, sorted by strOrderBy, using the caller's connection and transaction. If
    ''' stTransaction is not Nothing it must belong to scConnection, because SqlCommand refuses a
    ''' transaction from another connection, and that failure is reported through the wrapping catch
    ''' below.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction) As clsDsPosTillCounts
        ' The Using block disposes the trace object on every exit path, including the rethrows in
        ' both catch blocks.
        Using objTrace As New modPerformance.TraceObject
            Dim strSQL As String, dsDataSet As clsDsPosTillCounts
            Try
                ' The sort text is concatenated, not parameterised, so it goes through
                ' CheckedOrderBy first. For example "[Value] DESC, DenominationID" passes and
                ' yields "... ORDER BY [Value] DESC, DenominationID", while "Value - 1" has a
                ' character outside the allowed set and throws.
                strSQL = "SELECT " & _
                            "[TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] " & _
                            "FROM [PosTillCounts] ORDER BY " & CheckedOrderBy(strOrderBy)
                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    ' CommandTimeout is in seconds, so a query running longer than a minute fails
                    ' with a SqlException and ends up in the general catch below.
                    cmdSelect.CommandTimeout = 60
                    Using adaAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                        ' The dataset is created inside the Try, so no partly built object escapes
                        ' when the command or adapter constructor fails.
                        dsDataSet = New clsDsPosTillCounts
                        ' Fill loads rows into the table named "PosTillCounts" and creates that
                        ' table if the typed dataset lacks it. With a closed connection the
                        ' adapter opens and closes it around the read; an already open connection
                        ' is left open.
                        adaAdapter.Fill(dsDataSet, "PosTillCounts")
                    End Using
                End Using
            Catch threadEx As Threading.ThreadAbortException
                ' This catch must stay ahead of the general one, or a thread abort would be
                ' wrapped as an ApplicationException. Rethrowing with a bare Throw keeps its
                ' original type and stack trace.
                objTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' The inner exception is kept and its message appended, so callers see a single
                ' exception type whether SQL Server, the connection or CheckedOrderBy failed. An
                ' invalid sort therefore surfaces as "...Error retrieving data...: Invalid sort
                ' order: ...".
                Throw New ApplicationException("clsDbPosTillCounts.GetDataSet: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
            ' Every failure path above throws, so this return runs only once Fill has completed
            ' and dsDataSet has been assigned.
            Return dsDataSet
        End Using
    End Function

    ''' <summary>
    ''' Filters by exact match on each supplied parameter. The name of each parameter is its column
    ''' name with a leading "@", and its value is the value to match. Passing no parameters returns
    ''' the whole table.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosTillCounts
        Using objTrace As New modPerformance.TraceObject
            Dim strSQL As String, spParam As SqlClient.SqlParameter, dsDataSet As clsDsPosTillCounts
            Try
                ' Holds one condition per parameter, in the order the caller passed them.
                Dim aWhere As New List(Of String)
                strSQL = "SELECT " & _
                            "[TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] " & _
                            "FROM [PosTillCounts]"
                ' Names are checked and the SQL built before any command exists, so a bad name
                ' fails without touching the database.
                For Each spParam In aspParams
                    ' The "@" prefix is required because the same name is used both as the SQL
                    ' parameter marker and, once stripped, as the column name.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Trim removes "@" from both ends of the name. "@DenominationID" becomes
                    ' "[DenominationID] = @DenominationID", and a name such as "@Count@" would
                    ' lose its trailing "@" as well.
                    aWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                ' Two parameters @fldSalesShiftID and @DenominationID produce " WHERE
                ' [fldSalesShiftID] = @fldSalesShiftID AND [DenominationID] = @DenominationID". An
                ' empty array adds no WHERE clause at all.
                If aWhere.Count > 0 Then strSQL &= " WHERE " & Join(aWhere.ToArray, " AND ")
                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60
                    ' The caller's own parameter objects are attached, so their names must match
                    ' the markers built above exactly. Types and sizes come from how the caller
                    ' constructed them.
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using adaAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                        dsDataSet = New clsDsPosTillCounts
                        adaAdapter.Fill(dsDataSet, "PosTillCounts")
                    End Using
                End Using
            Catch threadEx As Threading.ThreadAbortException
                objTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetDataSet: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
            Return dsDataSet
        End Using
    End Function

    ''' <summary>
    ''' Combines the exact-match filter of GetDataSet with the validated sort of GetDataSetSort,
    ''' running on the caller's connection and transaction.
    ''' </summary>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosTillCounts
        Using objTrace As New modPerformance.TraceObject
            Dim strSQL As String, spParam As SqlClient.SqlParameter, dsDataSet As clsDsPosTillCounts
            Try
                Dim aWhere As New List(Of String)
                strSQL = "SELECT " & _
                            "[TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] " & _
                            "FROM [PosTillCounts]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    aWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                ' The WHERE clause must come before ORDER BY, so the filter is appended first.
                If aWhere.Count > 0 Then strSQL &= " WHERE " & Join(aWhere.ToArray, " AND ")
                ' The sort is validated here, after the filter is built, so a bad parameter name
                ' is reported before a bad sort order.
                strSQL &= " ORDER BY " & CheckedOrderBy(strOrderBy)
                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using adaAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                        dsDataSet = New clsDsPosTillCounts
                        adaAdapter.Fill(dsDataSet, "PosTillCounts")
                    End Using
                End Using
            Catch threadEx As Threading.ThreadAbortException
                objTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetDataSet: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
            Return dsDataSet
        End Using
    End Function

    ''' <summary>
    ''' Like GetDataSet, but a parameter whose value is a String is compared with LIKE. The caller
    ''' therefore puts any wildcards into the value itself, for example "10%". A value with no
    ''' wildcard behaves like an exact match, apart from LIKE's own handling of "_", "%" and "[".
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosTillCounts
        Using objTrace As New modPerformance.TraceObject
            Dim strSQL As String, spParam As SqlClient.SqlParameter, dsDataSet As clsDsPosTillCounts
            Try
                Dim aWhere As New List(Of String)
                strSQL = "SELECT " & _
                            "[TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] " & _
                            "FROM [PosTillCounts]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The choice of operator depends on the runtime type of Value, not on the
                    ' parameter's SqlDbType. Numbers, dates and DBNull.Value all get "=", and so
                    ' does a string parameter whose Value has not been set yet.
                    If TypeOf spParam.Value Is String Then
                        ' For a parameter @Value holding the string "5%", this builds "[Value]
                        ' LIKE @Value", which matches any stored value starting with 5 when the
                        ' column is compared as text.
                        aWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' Non-string values keep exact equality, so they behave exactly as they do
                        ' in GetDataSet.
                        aWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aWhere.Count > 0 Then strSQL &= " WHERE " & Join(aWhere.ToArray, " AND ")
                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using adaAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                        dsDataSet = New clsDsPosTillCounts
                        adaAdapter.Fill(dsDataSet, "PosTillCounts")
                    End Using
                End Using
            Catch threadEx As Threading.ThreadAbortException
                objTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetDataSet: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
            Return dsDataSet
        End Using
    End Function

    ''' <summary>
    ''' The LIKE filter of GetDataSetLike plus the validated sort, running on the caller's
    ''' connection and transaction. The WHERE clause is completed before ORDER BY is appended.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosTillCounts
        Using objTrace As New modPerformance.TraceObject
            Dim strSQL As String, spParam As SqlClient.SqlParameter, dsDataSet As clsDsPosTillCounts
            Try
                Dim aWhere As New List(Of String)
                strSQL = "SELECT " & _
                            "[TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] " & _
                            "FROM [PosTillCounts]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' As in GetDataSetLike, strings use LIKE and every other value uses "=".
                    If TypeOf spParam.Value Is String Then
                        aWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aWhere.Count > 0 Then strSQL &= " WHERE " & Join(aWhere.ToArray, " AND ")
                ' An empty or whitespace-only strOrderBy fails the pattern check and throws, so
                ' callers who want no sort must use GetDataSetLike.
                strSQL &= " ORDER BY " & CheckedOrderBy(strOrderBy)
                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using adaAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                        dsDataSet = New clsDsPosTillCounts
                        adaAdapter.Fill(dsDataSet, "PosTillCounts")
                    End Using
                End Using
            Catch threadEx As Threading.ThreadAbortException
                objTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetDataSet: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
            Return dsDataSet
        End Using
    End Function

    ''' <summary>
    ''' Loads the rows whose TillCountID equals intTillCountID. It builds the same query as
    ''' GetRecord with an integer and differs only in the prefix of its error message. When nothing
    ''' matches, the returned dataset holds an empty PosTillCounts table.
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal intTillCountID As Integer) As clsDsPosTillCounts
        Using objTrace As New modPerformance.TraceObject
            Dim strSQL As String, dsDataSet As clsDsPosTillCounts
            Try
                strSQL = "SELECT " & _
                            "[TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] " & _
                            "FROM [PosTillCounts] WHERE [TillCountID] = @TillCountID"
                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Integer argument, so no explicit
                    ' SqlDbType is needed for this key.
                    cmdSelect.Parameters.AddWithValue("@TillCountID", intTillCountID)
                    Using adaAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                        dsDataSet = New clsDsPosTillCounts
                        adaAdapter.Fill(dsDataSet, "PosTillCounts")
                    End Using
                End Using
            Catch threadEx As Threading.ThreadAbortException
                objTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetDataSet: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
            Return dsDataSet
        End Using
    End Function

    ''' <summary>
    ''' Returns a dataset, not a row, so callers check the row count of the PosTillCounts table.
    ''' Zero rows means the ID was not found.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal intTillCountID As Integer) As clsDsPosTillCounts
        Using objTrace As New modPerformance.TraceObject
            Dim strSQL As String, dsDataSet As clsDsPosTillCounts
            Try
                strSQL = "SELECT " & _
                            "[TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] " & _
                            "FROM [PosTillCounts] WHERE [TillCountID] = @TillCountID"
                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60
                    ' The parameter name must match the "@TillCountID" marker in the SQL text
                    ' above.
                    cmdSelect.Parameters.AddWithValue("@TillCountID", intTillCountID)
                    Using adaAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                        dsDataSet = New clsDsPosTillCounts
                        adaAdapter.Fill(dsDataSet, "PosTillCounts")
                    End Using
                End Using
            Catch threadEx As Threading.ThreadAbortException
                objTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' The "GetRecord" prefix in the message tells which method family failed, since
                ' the SQL is the same as GetDataSet by ID.
                Throw New ApplicationException("clsDbPosTillCounts.GetRecord: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
            ' The result holds as many rows as the database returns for that ID. Nothing here
            ' limits it to one.
            Return dsDataSet
        End Using
    End Function

    ''' <summary>
    ''' Exact-match filtering identical to the parameter-array GetDataSet, with its errors labelled
    ''' GetRecord. With no parameters it returns every row, not a single record.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosTillCounts
        Using objTrace As New modPerformance.TraceObject
            Dim strSQL As String, spParam As SqlClient.SqlParameter, dsDataSet As clsDsPosTillCounts
            Try
                Dim aWhere As New List(Of String)
                strSQL = "SELECT " & _
                            "[TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] " & _
                            "FROM [PosTillCounts]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    aWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                ' The same AND-joined equality clause as GetDataSet, so parameter order affects
                ' only the text of the SQL, not the result.
                If aWhere.Count > 0 Then strSQL &= " WHERE " & Join(aWhere.ToArray, " AND ")
                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using adaAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                        dsDataSet = New clsDsPosTillCounts
                        adaAdapter.Fill(dsDataSet, "PosTillCounts")
                    End Using
                End Using
            Catch threadEx As Threading.ThreadAbortException
                objTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetRecord: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
            Return dsDataSet
        End Using
    End Function

    ''' <summary>
    ''' The LIKE-for-strings, "=" for other values filter of GetDataSetLike, returned as a new
    ''' dataset with errors labelled GetRecord.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsPosTillCounts
        Using objTrace As New modPerformance.TraceObject
            Dim strSQL As String, spParam As SqlClient.SqlParameter, dsDataSet As clsDsPosTillCounts
            Try
                Dim aWhere As New List(Of String)
                strSQL = "SELECT " & _
                            "[TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] " & _
                            "FROM [PosTillCounts]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' A string value selects LIKE, so the caller must escape "%", "_" or "[" in
                    ' the value to match them literally.
                    If TypeOf spParam.Value Is String Then
                        aWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aWhere.Count > 0 Then strSQL &= " WHERE " & Join(aWhere.ToArray, " AND ")
                Using cmdSelect As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    cmdSelect.CommandTimeout = 60
                    cmdSelect.Parameters.AddRange(aspParams)
                    Using adaAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                        dsDataSet = New clsDsPosTillCounts
                        adaAdapter.Fill(dsDataSet, "PosTillCounts")
                    End Using
                End Using
            Catch threadEx As Threading.ThreadAbortException
                objTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetRecord: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
            Return dsDataSet
        End Using
    End Function

#End Region

#Region "Fill Methods"
    ''' <summary>
    ''' Adds every row of PosTillCounts to the caller's dataset, using a connection it opens itself.
    ''' It takes part in no transaction the caller may hold, and repeated calls add rows again
    ''' unless the table has a primary key for Fill to merge on.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
        Using objTrace As New modPerformance.TraceObject
            Dim strSQL As String
            Try
                strSQL = "SELECT " & _
                            "[TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] " & _
                            "FROM [PosTillCounts]"
                ' A new connection per call. The Using block closes and disposes it even when Open
                ' or Fill throws.
                Using cnConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSQL, cnConnection)
                        cmdSelect.CommandTimeout = 60
                        Using adaAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                            ' Rows go into the table named "PosTillCounts" in dsDataSet, which
                            ' Fill creates if it is missing. Tables already in the dataset under
                            ' other names are left alone.
                            adaAdapter.Fill(dsDataSet, "PosTillCounts")
                        End Using
                    End Using
                    ' This explicit close runs only on success. On an exception, the disposal at
                    ' End Using closes the connection instead.
                    cnConnection.Close()
                End Using
            Catch threadEx As Threading.ThreadAbortException
                objTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.Fill: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Adds all rows, in the validated sort order, to the caller's dataset, using its own
    ''' short-lived connection. The sort is checked before the connection is opened, so an invalid
    ''' order costs no round trip.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
        Using objTrace As New modPerformance.TraceObject
            Dim strSQL As String
            Try
                ' The validation runs while strSQL is built, so an invalid sort throws before any
                ' connection exists and comes out wrapped with the "Fill" prefix.
                strSQL = "SELECT " & _
                              "[TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] " & _
                              "FROM [PosTillCounts] ORDER BY " & CheckedOrderBy(strOrderBy)
                Using cnConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSQL, cnConnection)
                        cmdSelect.CommandTimeout = 60
                        Using adaAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                            adaAdapter.Fill(dsDataSet, "PosTillCounts")
                        End Using
                    End Using
                    cnConnection.Close()
                End Using
            Catch threadEx As Threading.ThreadAbortException
                objTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.Fill: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        Using objTrace As New modPerformance.TraceObject
            Dim strSQL As String, spParam As SqlClient.SqlParameter
            Try
                Dim aWhere As New List(Of String)
                strSQL = "SELECT " & _
                              "[TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] " & _
                              "FROM [PosTillCounts]"
                ' All names are validated and the WHERE text completed before a connection is
                ' opened.
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    aWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If aWhere.Count > 0 Then strSQL &= " WHERE " & Join(aWhere.ToArray, " AND ")
                ' Opening happens only after the SQL is fully built, so a bad parameter name fails
                ' without a database connection.
                Using cnConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSQL, cnConnection)
                        cmdSelect.CommandTimeout = 60
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using adaAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                            adaAdapter.Fill(dsDataSet, "PosTillCounts")
                        End Using
                    End Using
                    cnConnection.Close()
                End Using
            Catch threadEx As Threading.ThreadAbortException
                objTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.Fill: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Exact-match filter plus validated sort, filled into the caller's dataset on a private
    ''' connection. An empty parameter array gives the same result as FillSort with no parameters.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        Using objTrace As New modPerformance.TraceObject
            Dim strSQL As String, spParam As SqlClient.SqlParameter
            Try
                Dim aWhere As New List(Of String)
                strSQL = "SELECT " & _
                              "[TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] " & _
                              "FROM [PosTillCounts]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    aWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If aWhere.Count > 0 Then strSQL &= " WHERE " & Join(aWhere.ToArray, " AND ")
                ' ORDER BY is appended after the optional WHERE clause. With no parameters the SQL
                ' becomes "... FROM [PosTillCounts] ORDER BY ..." directly.
                strSQL &= " ORDER BY " & CheckedOrderBy(strOrderBy)
                Using cnConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSQL, cnConnection)
                        cmdSelect.CommandTimeout = 60
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using adaAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                            adaAdapter.Fill(dsDataSet, "PosTillCounts")
                        End Using
                    End Using
                    cnConnection.Close()
                End Using
            Catch threadEx As Threading.ThreadAbortException
                objTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.Fill: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Fills the caller's dataset using LIKE for string-valued parameters and "=" for all others,
    ''' over its own connection. Wildcards come from the caller's values.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        Using objTrace As New modPerformance.TraceObject
            Dim strSQL As String, spParam As SqlClient.SqlParameter
            Try
                Dim aWhere As New List(Of String)
                strSQL = "SELECT " & _
                              "[TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] " & _
                              "FROM [PosTillCounts]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The runtime type of Value decides the operator, as in GetDataSetLike. A
                    ' DBNull value gets "=", not LIKE.
                    If TypeOf spParam.Value Is String Then
                        aWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If aWhere.Count > 0 Then strSQL &= " WHERE " & Join(aWhere.ToArray, " AND ")
                ' The connection is opened only after the WHERE clause is built, and it stays
                ' outside any caller transaction.
                Using cnConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    cnConnection.Open()
                    Using cmdSelect As New SqlClient.SqlCommand(strSQL, cnConnection)
                        cmdSelect.CommandTimeout = 60
                        cmdSelect.Parameters.AddRange(aspParams)
                        Using adaAdapter As New SqlClient.SqlDataAdapter(cmdSelect)
                            adaAdapter.Fill(dsDataSet, "PosTillCounts")
                        End Using
                    End Using
                    cnConnection.Close()
                End Using
            Catch threadEx As Threading.ThreadAbortException
                objTrace.Exception(threadEx)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.Fill: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

    ''' <summary>
    ''' Checks a caller-supplied sort expression before it is concatenated into SQL. It accepts a
    ''' comma-separated list of names made of letters, digits, underscores, square brackets and
    ''' dots, each optionally followed by ASC or DESC. Nothing else is allowed, and the input is
    ''' returned unchanged if it passes.
    ''' </summary>
    Private Shared Function CheckedOrderBy(ByVal strOrderBy As String) As String
        ' Nothing and whitespace-only input both fail here. For example "[fldSalesShiftID] asc ,
        ' TillCountID" passes because matching ignores case and whitespace around commas, while
        ' "Count(1)" fails on the parentheses.
        If strOrderBy Is Nothing OrElse Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, "^\s*[\w\[\]\.]+(\s+(ASC|DESC))?(\s*,\s*[\w\[\]\.]+(\s+(ASC|DESC))?)*\s*$", Text.RegularExpressions.RegexOptions.IgnoreCase) Then
            Throw New ApplicationException("Invalid sort order: " & strOrderBy)
        End If
        ' The accepted string is returned as given, without trimming or bracketing, so the SQL
        ' receives the caller's exact text.
        Return strOrderBy
    End Function

End Class

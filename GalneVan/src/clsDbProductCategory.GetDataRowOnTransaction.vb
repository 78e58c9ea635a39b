' Reads rows of the ProductCategory table from SQL Server and returns them as a typed data set, a
' typed data table or a single typed data row. Every method selects the same ten columns and may
' add a WHERE clause, either a fixed id filter or predicates built from the names of the
' SqlParameter objects the caller passes. Some methods also add an ORDER BY clause. Each method
' fills its result through a SqlDataAdapter on the caller's connection; the data-row and
' data-table methods also attach the caller's transaction to the command. All methods handle
' errors the same way: a thread abort is traced and rethrown unchanged, and any other failure is
' traced and wrapped in an ApplicationException whose message names the method and the table.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProductCategory

#Region "Generated code from Table ProductCategory"

    #Region "GetDataSet"

    ''' <summary>
    ''' Returns the rows that match every supplied parameter, comparing String values with LIKE and
    ''' all other values with equality, sorted by strOrderBy. With no parameters, the whole table
    ''' comes back. With an empty or Nothing strOrderBy, the clause becomes ORDER BY (SELECT NULL),
    ''' which is valid syntax but leaves the row order to the server.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort( _
            ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams As SqlParameter() _
        ) As clsDsProductCategory

        ' The trace object encloses the whole Try, so it is disposed only after the method has
        ' returned a result or thrown.
        Using toTraceObject As New modPerformance.TraceObject()
            Try

                Dim strSql As String
                Dim spParam As SqlParameter

                ' Collects one predicate per parameter. They are joined with AND below, so a row
                ' must satisfy all of them to be returned.
                Dim aColumns As New List(Of String)

                strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], " _
                       & "[fldProductCategoryActive], " _
                       & "[ProductCategoryForeColor], [ProductCategoryBackColor], " _
                       & "[ProductCategorySortOrder], [ProductCategoryDescription], " _
                       & "[ProductID], [ProductCategoryActive], " _
                       & "[fldProductCategoryGroup] " _
                       & "FROM [ProductCategory]"

                ' Column names come straight from parameter names, so each name must match a
                ' ProductCategory column exactly, apart from the '@'. Otherwise the server rejects
                ' the query as naming an invalid column.
                For Each spParam In aspParams
                    ' This check runs inside the Try, so its exception is caught by the general
                    ' handler below and wrapped. A caller that passes "ProductID" sees a message
                    ' that begins "clsDbProductCategory.GetDataSet: Error retrieving data from
                    ' table "ProductCategory": Parameter name missing leading '@'."
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. " _
                            & "Parameter: " & spParam.ParameterName _
                        )
                    End If
                    ' The operator is chosen from the runtime type of Value. A String such as
                    ' "Fruit%" is compared with LIKE, so the caller supplies any % or _ wildcards.
                    ' DBNull.Value is not a String, so it gets "=", and under the default
                    ' ANSI_NULLS setting that matches no rows.
                    If TypeOf spParam.Value Is String Then
                        ' Trim("@"c) strips '@' from both ends of the name. For example,
                        ' "@fldProductCategoryDescription" becomes
                        ' "[fldProductCategoryDescription] LIKE @fldProductCategoryDescription".
                        aColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "]" _
                            & " LIKE " & spParam.ParameterName)
                    Else
                        aColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "]" _
                            & " = " & spParam.ParameterName)
                    End If
                Next

                ' An empty ParamArray leaves aColumns empty, so no WHERE is appended and the query
                ' reads every row.
                If aColumns.Count > 0 Then
                    ' Two parameters, @ProductID = 5 and @fldProductCategoryDescription = "A%",
                    ' produce " WHERE [ProductID] = @ProductID AND [fldProductCategoryDescription]
                    ' LIKE @fldProductCategoryDescription".
                    strSql &= " WHERE " & Join(aColumns.ToArray(), " AND ")
                End If

                ' strOrderBy is appended to the SQL text exactly as given. It must be a valid
                ' ORDER BY list for this table, such as "[ProductCategorySortOrder],
                ' [fldProductCategoryDescription]".
                strSql &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' No transaction is set on this command, so it needs a connection with no pending
                ' local transaction; otherwise SqlClient raises an InvalidOperationException. Fill
                ' opens a closed connection and closes it again afterwards, and leaves an already
                ' open connection open.
                Using cmCommand As New SqlCommand(strSql, scConnection)
                    ' CommandTimeout is in seconds. This gives the query 60 seconds instead of
                    ' SqlClient's default of 30.
                    cmCommand.CommandTimeout = 60
                    ' The same parameter objects whose names were written into the WHERE text are
                    ' attached here, so every placeholder has a value. A parameter that already
                    ' belongs to another command's collection makes AddRange throw, and that error
                    ' is then wrapped below.
                    cmCommand.Parameters.AddRange(aspParams)

                    Using daDataAdapter As New SqlDataAdapter(cmCommand)
                        ' A fresh typed data set is built on each call and handed to the caller,
                        ' who owns it; it is not disposed here.
                        Dim toDataSet As New clsDsProductCategory()

                        ' Rows go into the data set's table named "ProductCategory". The adapter
                        ' matches the ten selected column names against that table's columns.
                        daDataAdapter.Fill(toDataSet, "ProductCategory")
                        Return toDataSet
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                ' A thread abort is traced and then rethrown as it is, so callers see the original
                ' exception type and stack trace rather than an ApplicationException.
                toTraceObject.Exception(exError)
                Throw
            Catch exError As Exception
                ' Every other failure, including the '@' check above and server errors such as an
                ' invalid order list, is traced here.
                toTraceObject.Exception(exError)
                ' The original exception is kept as InnerException, and its message is appended
                ' after the method-and-table prefix so the first line of a log shows the cause.
                Throw New ApplicationException( _
                    "clsDbProductCategory.GetDataSet: " _
                    & "Error retrieving data from table ""ProductCategory"": " _
                    & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the rows whose fldProductCategoryID equals the given value, with no ORDER BY. The
    ''' data set's table is empty when no row has that id.
    ''' </summary>
    Friend Shared Function GetDataSet( _
            ByVal scConnection As SqlConnection, _
            ByVal lngfldProductCategoryID As Long _
        ) As clsDsProductCategory

        Using toTraceObject As New modPerformance.TraceObject()
            Try

                Dim strSql As String

                ' The id is sent only as the @fldProductCategoryID parameter; its value never
                ' becomes part of the SQL text.
                strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], " _
                       & "[fldProductCategoryActive], " _
                       & "[ProductCategoryForeColor], [ProductCategoryBackColor], " _
                       & "[ProductCategorySortOrder], [ProductCategoryDescription], " _
                       & "[ProductID], [ProductCategoryActive], " _
                       & "[fldProductCategoryGroup] " _
                       & "FROM [ProductCategory] " _
                       & "WHERE [fldProductCategoryID] = @fldProductCategoryID"

                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    ' AddWithValue infers the parameter type from the .NET value, so a Long is
                    ' sent as bigint and the server converts as needed to compare it with the
                    ' column.
                    cmCommand.Parameters.AddWithValue("@fldProductCategoryID", lngfldProductCategoryID)

                    Using daDataAdapter As New SqlDataAdapter(cmCommand)
                        Dim toDataSet As New clsDsProductCategory()

                        ' Rows are filled into the same "ProductCategory" table name as the other
                        ' data-set methods, so callers read the result the same way whichever
                        ' method filled it.
                        daDataAdapter.Fill(toDataSet, "ProductCategory")
                        Return toDataSet
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                ' The abort is rethrown unchanged, matching the handling in the other methods.
                toTraceObject.Exception(exError)
                Throw
            Catch exError As Exception
                toTraceObject.Exception(exError)
                ' The wrapper's message starts with "clsDbProductCategory.GetDataSet" and carries
                ' the original exception as InnerException.
                Throw New ApplicationException( _
                    "clsDbProductCategory.GetDataSet: " _
                    & "Error retrieving data from table ""ProductCategory"": " _
                    & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same filter as GetDataSet by id, with strOrderBy appended to the SQL text as given. The same
    ''' rule applies as for GetDataSetLikeSort: an invalid order list fails at the server.
    ''' </summary>
    Friend Shared Function GetDataSetSort( _
            ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, _
            ByVal lngfldProductCategoryID As Long _
        ) As clsDsProductCategory

        ' The trace object spans the whole call, as in the other methods.
        Using toTraceObject As New modPerformance.TraceObject()
            Try

                Dim strSql As String

                ' With an empty strOrderBy, the text ends "ORDER BY (SELECT NULL)". SQL Server
                ' rejects a bare ORDER BY and a plain constant such as ORDER BY NULL, but accepts
                ' this subquery, which sorts nothing. So ids with several rows come back in server
                ' order.
                strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], " _
                       & "[fldProductCategoryActive], " _
                       & "[ProductCategoryForeColor], [ProductCategoryBackColor], " _
                       & "[ProductCategorySortOrder], [ProductCategoryDescription], " _
                       & "[ProductID], [ProductCategoryActive], " _
                       & "[fldProductCategoryGroup] " _
                       & "FROM [ProductCategory] " _
                       & "WHERE [fldProductCategoryID] = @fldProductCategoryID " _
                       & "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    ' The id is the only parameter; strOrderBy goes into the SQL text, not into a
                    ' parameter.
                    cmCommand.Parameters.AddWithValue("@fldProductCategoryID", lngfldProductCategoryID)

                    Using daDataAdapter As New SqlDataAdapter(cmCommand)
                        Dim toDataSet As New clsDsProductCategory()

                        ' The filled table keeps the sorted order, since Fill adds rows in the
                        ' order they are read.
                        daDataAdapter.Fill(toDataSet, "ProductCategory")
                        Return toDataSet
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                toTraceObject.Exception(exError)
                Throw
            Catch exError As Exception
                toTraceObject.Exception(exError)
                ' Wrapped with the same "GetDataSet" prefix and table name as the unsorted method;
                ' the original error is kept as InnerException.
                Throw New ApplicationException( _
                    "clsDbProductCategory.GetDataSet: " _
                    & "Error retrieving data from table ""ProductCategory"": " _
                    & exError.Message, exError)
            End Try
        End Using
    End Function

    #End Region

    #Region "GetOneRecord"

    ''' <summary>
    ''' Runs the same query as GetDataSet by id and returns the same kind of data set; only the
    ''' method name in wrapped error messages differs.
    ''' </summary>
    Friend Shared Function GetRecord( _
            ByVal scConnection As SqlConnection, _
            ByVal lngfldProductCategoryID As Long _
        ) As clsDsProductCategory

        Using toTraceObject As New modPerformance.TraceObject()
            Try

                Dim strSql As String

                strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], " _
                       & "[fldProductCategoryActive], " _
                       & "[ProductCategoryForeColor], [ProductCategoryBackColor], " _
                       & "[ProductCategorySortOrder], [ProductCategoryDescription], " _
                       & "[ProductID], [ProductCategoryActive], " _
                       & "[fldProductCategoryGroup] " _
                       & "FROM [ProductCategory] " _
                       & "WHERE [fldProductCategoryID] = @fldProductCategoryID"

                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    ' The same bigint parameter as the other id lookups, so a caller can use
                    ' either method and get the same rows.
                    cmCommand.Parameters.AddWithValue("@fldProductCategoryID", lngfldProductCategoryID)

                    Using daDataAdapter As New SqlDataAdapter(cmCommand)
                        Dim toDataSet As New clsDsProductCategory()

                        daDataAdapter.Fill(toDataSet, "ProductCategory")
                        ' The caller gets the whole data set even when it holds a single row, and
                        ' must read the "ProductCategory" table to reach it.
                        Return toDataSet
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                toTraceObject.Exception(exError)
                Throw
            Catch exError As Exception
                toTraceObject.Exception(exError)
                ' The message prefix "clsDbProductCategory.GetRecord" identifies this method in
                ' traces.
                Throw New ApplicationException( _
                    "clsDbProductCategory.GetRecord: " _
                    & "Error retrieving data from table ""ProductCategory"": " _
                    & exError.Message, exError)
            End Try
        End Using
    End Function

    Friend Shared Function GetRecord( _
            ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams As SqlParameter() _
        ) As clsDsProductCategory

        Using toTraceObject As New modPerformance.TraceObject()
            Try

                Dim strSql As String
                Dim spParam As SqlParameter

                Dim aColumns As New List(Of String)

                strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], " _
                       & "[fldProductCategoryActive], " _
                       & "[ProductCategoryForeColor], [ProductCategoryBackColor], " _
                       & "[ProductCategorySortOrder], [ProductCategoryDescription], " _
                       & "[ProductID], [ProductCategoryActive], " _
                       & "[fldProductCategoryGroup] " _
                       & "FROM [ProductCategory]"

                For Each spParam In aspParams
                    ' As in the other parameter-driven methods, a name without a leading '@' stops
                    ' the query before anything is sent, and the error is wrapped by the handler
                    ' below.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. " _
                            & "Parameter: " & spParam.ParameterName _
                        )
                    End If
                    ' Always an equality predicate. For example, "@ProductID" with value 3 becomes
                    ' "[ProductID] = @ProductID", and the value itself is bound by the parameter.
                    aColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "]" _
                        & " = " & spParam.ParameterName)
                Next

                If aColumns.Count > 0 Then
                    ' Predicates are joined with AND in ParamArray order. The order changes only
                    ' the text, not which rows match.
                    strSql &= " WHERE " & Join(aColumns.ToArray(), " AND ")
                End If

                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    ' Binding the caller's own parameter objects means the SqlDbType, Size or
                    ' other settings on them are what reach the server.
                    cmCommand.Parameters.AddRange(aspParams)

                    Using daDataAdapter As New SqlDataAdapter(cmCommand)
                        Dim toDataSet As New clsDsProductCategory()

                        daDataAdapter.Fill(toDataSet, "ProductCategory")
                        ' When nothing matches, the returned data set has an empty
                        ' "ProductCategory" table; Nothing is not returned.
                        Return toDataSet
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                toTraceObject.Exception(exError)
                Throw
            Catch exError As Exception
                toTraceObject.Exception(exError)
                ' Parameter-name errors and server errors both arrive here wrapped, with the
                ' "GetRecord" prefix.
                Throw New ApplicationException( _
                    "clsDbProductCategory.GetRecord: " _
                    & "Error retrieving data from table ""ProductCategory"": " _
                    & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Uses the same predicate rules as GetDataSetLikeSort (LIKE for String values, "=" otherwise)
    ''' but adds no ORDER BY, so the row order is up to the server.
    ''' </summary>
    Friend Shared Function GetRecordLike( _
            ByVal scConnection As SqlConnection, _
            ByVal ParamArray aspParams As SqlParameter() _
        ) As clsDsProductCategory

        Using toTraceObject As New modPerformance.TraceObject()
            Try

                Dim strSql As String
                Dim spParam As SqlParameter

                Dim aColumns As New List(Of String)

                strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], " _
                       & "[fldProductCategoryActive], " _
                       & "[ProductCategoryForeColor], [ProductCategoryBackColor], " _
                       & "[ProductCategorySortOrder], [ProductCategoryDescription], " _
                       & "[ProductID], [ProductCategoryActive], " _
                       & "[fldProductCategoryGroup] " _
                       & "FROM [ProductCategory]"

                For Each spParam In aspParams
                    ' The name check comes before any predicate is added, so one bad name among
                    ' several fails the whole call.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. " _
                            & "Parameter: " & spParam.ParameterName _
                        )
                    End If
                    ' For mixed input such as @ProductID = 7 and @fldProductCategoryDescription =
                    ' "%Red%", this produces "[ProductID] = @ProductID AND
                    ' [fldProductCategoryDescription] LIKE @fldProductCategoryDescription".
                    If TypeOf spParam.Value Is String Then
                        aColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "]" _
                            & " LIKE " & spParam.ParameterName)
                    Else
                        aColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "]" _
                            & " = " & spParam.ParameterName)
                    End If
                Next

                ' With no parameters, the query has no WHERE clause and every row is returned.
                If aColumns.Count > 0 Then
                    strSql &= " WHERE " & Join(aColumns.ToArray(), " AND ")
                End If

                Using cmCommand As New SqlCommand(strSql, scConnection)
                    cmCommand.CommandTimeout = 60
                    ' The parameters are bound after the text is built; the names written into the
                    ' predicates are what link the two.
                    cmCommand.Parameters.AddRange(aspParams)

                    Using daDataAdapter As New SqlDataAdapter(cmCommand)
                        Dim toDataSet As New clsDsProductCategory()

                        daDataAdapter.Fill(toDataSet, "ProductCategory")
                        ' The result may hold many rows, since a wildcard pattern can match
                        ' several descriptions.
                        Return toDataSet
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                toTraceObject.Exception(exError)
                Throw
            Catch exError As Exception
                toTraceObject.Exception(exError)
                ' The wrapper uses the "GetRecord" prefix, the same as the equality overloads.
                Throw New ApplicationException( _
                    "clsDbProductCategory.GetRecord: " _
                    & "Error retrieving data from table ""ProductCategory"": " _
                    & exError.Message, exError)
            End Try
        End Using
    End Function

    #End Region

    #Region "GetOneDataRow"

    ''' <summary>
    ''' Reads the whole table with no filter and no ORDER BY, and returns the first row the server
    ''' sends, or Nothing when the table is empty. The query runs under the given transaction.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDrProductCategory

        Using toTraceObject As New modPerformance.TraceObject()
            ' Declared outside the Try so that it is still in scope at the Return after End Try.
            ' It stays Nothing unless a row is found.
            Dim toDataRow As clsDrProductCategory = Nothing

            Try

                Dim strSql As String

                strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], " _
                       & "[fldProductCategoryActive], " _
                       & "[ProductCategoryForeColor], [ProductCategoryBackColor], " _
                       & "[ProductCategorySortOrder], [ProductCategoryDescription], " _
                       & "[ProductID], [ProductCategoryActive], " _
                       & "[fldProductCategoryGroup] " _
                       & "FROM [ProductCategory]"

                ' SqlClient requires a command on a connection with a pending local transaction to
                ' carry that same transaction; otherwise execution throws
                ' InvalidOperationException. Nothing is accepted when no transaction is pending.
                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    Using daDataAdapter As New SqlDataAdapter(cmCommand)
                        ' The table is disposed at End Using, but disposing it does not remove its
                        ' rows, so the row taken from it can still be read after this block.
                        Using toDataTable As New clsDtProductCategory()
                            daDataAdapter.Fill(toDataTable)

                            ' An empty result leaves toDataRow as Nothing, so callers must test
                            ' for Nothing before using it.
                            If toDataTable.Rows.Count > 0 Then
                                ' Only the first row is kept; any other rows read into the table
                                ' are dropped when the method returns.
                                toDataRow = toDataTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                toTraceObject.Exception(exError)
                Throw
            Catch exError As Exception
                toTraceObject.Exception(exError)
                Throw New ApplicationException( _
                    "clsDbProductCategory.GetDataRow: " _
                    & "Error retrieving data from table ""ProductCategory"": " _
                    & exError.Message, exError)
            End Try

            ' Reached only when no exception was thrown. The value is either the first row or
            ' Nothing.
            Return toDataRow
        End Using
    End Function

    ''' <summary>
    ''' Filters with "=" on each parameter under the given transaction and returns the first
    ''' matching row, or Nothing. With no parameters, it behaves like the unfiltered GetDataRow.
    ''' </summary>
    Friend Shared Function GetDataRow( _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams As SqlParameter() _
        ) As clsDrProductCategory

        Using toTraceObject As New modPerformance.TraceObject()
            Dim toDataRow As clsDrProductCategory = Nothing

            Try

                Dim strSql As String
                Dim spParam As SqlParameter

                Dim aColumns As New List(Of String)

                strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], " _
                       & "[fldProductCategoryActive], " _
                       & "[ProductCategoryForeColor], [ProductCategoryBackColor], " _
                       & "[ProductCategorySortOrder], [ProductCategoryDescription], " _
                       & "[ProductID], [ProductCategoryActive], " _
                       & "[fldProductCategoryGroup] " _
                       & "FROM [ProductCategory]"

                For Each spParam In aspParams
                    ' A name without '@' throws before the command is built, and the general
                    ' handler wraps the error.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. " _
                            & "Parameter: " & spParam.ParameterName _
                        )
                    End If
                    ' Equality is used for every type here, so a String value with % is matched
                    ' literally rather than as a pattern.
                    aColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "]" _
                        & " = " & spParam.ParameterName)
                Next

                If aColumns.Count > 0 Then
                    ' Predicates are joined with AND, so the row returned must satisfy every
                    ' parameter.
                    strSql &= " WHERE " & Join(aColumns.ToArray(), " AND ")
                End If

                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    ' The caller's parameters are attached to a command that already carries
                    ' stTransaction, so the lookup sees that transaction's uncommitted changes.
                    cmCommand.Parameters.AddRange(aspParams)

                    Using daDataAdapter As New SqlDataAdapter(cmCommand)
                        Using toDataTable As New clsDtProductCategory()
                            daDataAdapter.Fill(toDataTable)

                            If toDataTable.Rows.Count > 0 Then
                                ' When several rows match, which one comes first depends on the
                                ' server, because no ORDER BY is sent.
                                toDataRow = toDataTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                toTraceObject.Exception(exError)
                Throw
            Catch exError As Exception
                toTraceObject.Exception(exError)
                ' Errors from this overload carry the "GetDataRow" prefix, the same as the other
                ' row methods.
                Throw New ApplicationException( _
                    "clsDbProductCategory.GetDataRow: " _
                    & "Error retrieving data from table ""ProductCategory"": " _
                    & exError.Message, exError)
            End Try

            Return toDataRow
        End Using
    End Function

    ''' <summary>
    ''' Like GetDataRow with parameters, but String values use LIKE. A pattern such as "A%" can
    ''' match many rows, of which only the first returned is kept.
    ''' </summary>
    Friend Shared Function GetDataRowLike( _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams As SqlParameter() _
        ) As clsDrProductCategory

        Using toTraceObject As New modPerformance.TraceObject()
            Dim toDataRow As clsDrProductCategory = Nothing

            Try

                Dim strSql As String
                Dim spParam As SqlParameter

                Dim aColumns As New List(Of String)

                strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], " _
                       & "[fldProductCategoryActive], " _
                       & "[ProductCategoryForeColor], [ProductCategoryBackColor], " _
                       & "[ProductCategorySortOrder], [ProductCategoryDescription], " _
                       & "[ProductID], [ProductCategoryActive], " _
                       & "[fldProductCategoryGroup] " _
                       & "FROM [ProductCategory]"

                For Each spParam In aspParams
                    ' The name check runs before LIKE or "=" is chosen, so an invalid name fails
                    ' whatever its value.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. " _
                            & "Parameter: " & spParam.ParameterName _
                        )
                    End If
                    ' The same type test as the other LIKE methods: only a String value gets LIKE,
                    ' and numbers, Booleans and DBNull.Value get "=".
                    If TypeOf spParam.Value Is String Then
                        aColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "]" _
                            & " LIKE " & spParam.ParameterName)
                    Else
                        aColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "]" _
                            & " = " & spParam.ParameterName)
                    End If
                Next

                If aColumns.Count > 0 Then
                    strSql &= " WHERE " & Join(aColumns.ToArray(), " AND ")
                End If

                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    ' Only the parameters named in the predicates are bound; the transaction comes
                    ' from the command's constructor.
                    cmCommand.Parameters.AddRange(aspParams)

                    Using daDataAdapter As New SqlDataAdapter(cmCommand)
                        Using toDataTable As New clsDtProductCategory()
                            daDataAdapter.Fill(toDataTable)

                            If toDataTable.Rows.Count > 0 Then
                                ' Returns a single row even when the pattern matched several rows.
                                toDataRow = toDataTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                toTraceObject.Exception(exError)
                Throw
            Catch exError As Exception
                toTraceObject.Exception(exError)
                ' Wrapped with the "GetDataRow" prefix, the same as the other row methods.
                Throw New ApplicationException( _
                    "clsDbProductCategory.GetDataRow: " _
                    & "Error retrieving data from table ""ProductCategory"": " _
                    & exError.Message, exError)
            End Try

            Return toDataRow
        End Using
    End Function

    ''' <summary>
    ''' Looks up one id under the given transaction and returns the first row with that id, or
    ''' Nothing when none exists.
    ''' </summary>
    Friend Shared Function GetDataRow( _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal lngfldProductCategoryID As Long _
        ) As clsDrProductCategory

        Using toTraceObject As New modPerformance.TraceObject()
            Dim toDataRow As clsDrProductCategory = Nothing

            Try

                Dim strSql As String

                strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], " _
                       & "[fldProductCategoryActive], " _
                       & "[ProductCategoryForeColor], [ProductCategoryBackColor], " _
                       & "[ProductCategorySortOrder], [ProductCategoryDescription], " _
                       & "[ProductID], [ProductCategoryActive], " _
                       & "[fldProductCategoryGroup] " _
                       & "FROM [ProductCategory] " _
                       & "WHERE [fldProductCategoryID] = @fldProductCategoryID"

                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    ' The Long id is sent as a bigint parameter, the same as in the data-set
                    ' lookups.
                    cmCommand.Parameters.AddWithValue("@fldProductCategoryID", lngfldProductCategoryID)

                    Using daDataAdapter As New SqlDataAdapter(cmCommand)
                        Using toDataTable As New clsDtProductCategory()
                            daDataAdapter.Fill(toDataTable)

                            If toDataTable.Rows.Count > 0 Then
                                ' Any other rows with the same id are ignored; only the first one
                                ' read is returned.
                                toDataRow = toDataTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                toTraceObject.Exception(exError)
                Throw
            Catch exError As Exception
                toTraceObject.Exception(exError)
                Throw New ApplicationException( _
                    "clsDbProductCategory.GetDataRow: " _
                    & "Error retrieving data from table ""ProductCategory"": " _
                    & exError.Message, exError)
            End Try

            ' Returns Nothing when the id is absent; callers must check for it before reading
            ' fields.
            Return toDataRow
        End Using
    End Function

    #End Region

    #Region "GetDataTable"

    ''' <summary>
    ''' Returns every row of the table in server order, read under the given transaction, as a typed
    ''' data table that the caller owns.
    ''' </summary>
    Friend Shared Function GetDataTable( _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction _
        ) As clsDtProductCategory

        Using toTraceObject As New modPerformance.TraceObject()
            Try

                Dim strSql As String

                strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], " _
                       & "[fldProductCategoryActive], " _
                       & "[ProductCategoryForeColor], [ProductCategoryBackColor], " _
                       & "[ProductCategorySortOrder], [ProductCategoryDescription], " _
                       & "[ProductID], [ProductCategoryActive], " _
                       & "[fldProductCategoryGroup] " _
                       & "FROM [ProductCategory]"

                ' The command carries the transaction, so this also works while the connection has
                ' a pending local transaction.
                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    Using daDataAdapter As New SqlDataAdapter(cmCommand)
                        ' Unlike in GetDataRow, the table is not disposed here because it is the
                        ' return value.
                        Dim toDataTable As New clsDtProductCategory()
                        daDataAdapter.Fill(toDataTable)

                        Return toDataTable
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                toTraceObject.Exception(exError)
                Throw
            Catch exError As Exception
                toTraceObject.Exception(exError)
                ' Wrapped with the "GetDataTable" prefix and the original error kept as
                ' InnerException.
                Throw New ApplicationException( _
                    "clsDbProductCategory.GetDataTable: " _
                    & "Error retrieving data from table ""ProductCategory"": " _
                    & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the whole table sorted by strOrderBy, under the given transaction. An empty or
    ''' Nothing strOrderBy leaves the order to the server.
    ''' </summary>
    Friend Shared Function GetDataTableSort( _
            ByVal strOrderBy As String, _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction _
        ) As clsDtProductCategory

        Using toTraceObject As New modPerformance.TraceObject()
            Try

                Dim strSql As String

                ' strOrderBy goes directly into the SQL text, so an unknown column name in it
                ' fails at the server and is wrapped below. ORDER BY (SELECT NULL) is valid syntax
                ' that sorts nothing.
                strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], " _
                       & "[fldProductCategoryActive], " _
                       & "[ProductCategoryForeColor], [ProductCategoryBackColor], " _
                       & "[ProductCategorySortOrder], [ProductCategoryDescription], " _
                       & "[ProductID], [ProductCategoryActive], " _
                       & "[fldProductCategoryGroup] " _
                       & "FROM [ProductCategory] " _
                       & "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    Using daDataAdapter As New SqlDataAdapter(cmCommand)
                        Dim toDataTable As New clsDtProductCategory()
                        ' Fill adds rows in the order the server returns them, so the table keeps
                        ' the requested sort.
                        daDataAdapter.Fill(toDataTable)

                        Return toDataTable
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                toTraceObject.Exception(exError)
                Throw
            Catch exError As Exception
                toTraceObject.Exception(exError)
                ' Wrapped with the "GetDataTable" prefix, including server errors caused by
                ' strOrderBy.
                Throw New ApplicationException( _
                    "clsDbProductCategory.GetDataTable: " _
                    & "Error retrieving data from table ""ProductCategory"": " _
                    & exError.Message, exError)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Filters with "=" on every parameter under the given transaction and returns all matching
    ''' rows. With no parameters, it returns the same rows as GetDataTable without parameters.
    ''' </summary>
    Friend Shared Function GetDataTable( _
            ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams As SqlParameter() _
        ) As clsDtProductCategory

        Using toTraceObject As New modPerformance.TraceObject()
            Try

                Dim strSql As String
                Dim spParam As SqlParameter

                Dim aColumns As New List(Of String)

                strSql = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], " _
                       & "[fldProductCategoryActive], " _
                       & "[ProductCategoryForeColor], [ProductCategoryBackColor], " _
                       & "[ProductCategorySortOrder], [ProductCategoryDescription], " _
                       & "[ProductID], [ProductCategoryActive], " _
                       & "[fldProductCategoryGroup] " _
                       & "FROM [ProductCategory]"

                For Each spParam In aspParams
                    ' Rejects a name without '@' before building any SQL, and the error is wrapped
                    ' below.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException( _
                            "Parameter name missing leading '@'. " _
                            & "Parameter: " & spParam.ParameterName _
                        )
                    End If
                    ' Strings are compared with "=" here too, so this overload never does pattern
                    ' matching.
                    aColumns.Add("[" & spParam.ParameterName.Trim("@"c) & "]" _
                        & " = " & spParam.ParameterName)
                Next

                If aColumns.Count > 0 Then
                    ' For example, the single parameter @fldProductCategoryActive = True gives "
                    ' WHERE [fldProductCategoryActive] = @fldProductCategoryActive".
                    strSql &= " WHERE " & Join(aColumns.ToArray(), " AND ")
                End If

                Using cmCommand As New SqlCommand(strSql, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    ' The caller's parameter objects are bound on a command that is already tied
                    ' to stTransaction.
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daDataAdapter As New SqlDataAdapter(cmCommand)
                        Dim toDataTable As New clsDtProductCategory()
                        ' Rows that match are added to a new typed table; no match leaves it
                        ' empty, not Nothing.
                        daDataAdapter.Fill(toDataTable)

                        Return toDataTable
                    End Using
                End Using

            Catch exError As Threading.ThreadAbortException
                toTraceObject.Exception(exError)
                Throw
            Catch exError As Exception
                toTraceObject.Exception(exError)
                ' Wrapped with the "GetDataTable" prefix and the table name, with the original
                ' error kept as InnerException.
                Throw New ApplicationException( _
                    "clsDbProductCategory.GetDataTable: " _
                    & "Error retrieving data from table ""ProductCategory"": " _
                    & exError.Message, exError)
            End Try
        End Using
    End Function

    #End Region

#End Region

End Class

' Reads rows of the ProductCategory table, either into the strongly typed clsDsProductCategory
' dataset or as a single clsDrProductCategory row. Every method starts from the same ten-column
' SELECT and adds one of two filters: a fixed match on [fldProductCategoryID], or a WHERE clause
' built from the names of caller-supplied SqlParameter objects and joined with AND. The Like
' variants compare string values with LIKE, and the Sort variants append an ORDER BY. The dataset
' methods open and close their own connection from g_strConnectionString, while the GetDataRow
' methods run on a connection the caller passes in and return only the first row. Each method runs
' inside a modPerformance.TraceObject and passes exceptions to it; thread aborts are rethrown
' unchanged, and other errors are wrapped in an ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbProductCategory


#Region " Properties "

#End Region


#Region " Constructors and finalizers "

#End Region


#Region " Public methods "

#Region " SELECT "

#Region " Get multiple record "

    ''' <summary>Get all matching records.</summary>
    ''' <param name="aspParams">Pairs of column name / value to use with the WHERE clause (joined with AND).</param>
    ''' <returns>A strongly typed dataset filled with data.</returns>
    ''' <remarks>To get all records, don't supply any parameter.</remarks>
    Friend Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDsProductCategory
        ' The filter is built from parameter names only: each SqlParameter named "@Column" becomes
        ' "[Column] = @Column", so the name must be a real column of ProductCategory. Called with
        ' no arguments, the ParamArray is empty, no WHERE is added, and the whole table is
        ' returned. The Using around the tracer disposes it on every exit, including the rethrows
        ' below.
        Using oTracer As New modPerformance.TraceObject
            ' The name check in the loop is also inside this Try. A bad name therefore raises an
            ' ApplicationException that the general Catch below catches and wraps again, so its
            ' text ends up after the "Error retrieving data" prefix.
            Try
                Dim strSQL As String
                Dim colConditions As New List(Of String)()

                ' Create basic select statement
                strSQL = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"

                ' The loop only writes SQL text; no value is read or checked here except in the
                ' Like variants.
                For Each parm In aspParams
                    ' The same string serves as the column name (after trimming) and as the
                    ' placeholder in the SQL text, and that placeholder needs the '@' prefix. The
                    ' check runs before any connection is opened. For example, "ProductID" is
                    ' rejected here and "@ProductID" passes.
                    If Not parm.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parm.ParameterName)
                    End If

                    ' Trim strips '@' from both ends, so "@ProductID" yields "[ProductID] =
                    ' @ProductID". The value never enters the SQL text; it travels as the
                    ' parameter value when the command runs.
                    colConditions.Add("[" & parm.ParameterName.Trim("@"c) & "] = " & parm.ParameterName)
                Next

                ' Conditions are combined only with AND. Parameters "@ProductID" and
                ' "@fldProductCategoryActive" give " WHERE [ProductID] = @ProductID AND
                ' [fldProductCategoryActive] = @fldProductCategoryActive". Rows must satisfy all
                ' of them.
                If colConditions.Count > 0 Then
                    strSQL &= " WHERE " & String.Join(" AND ", colConditions.ToArray)
                End If

                ' Open and query table
                Using scDalvenix As New SqlConnection(g_strConnectionString)
                    ' The connection is opened before Fill, so Fill finds it open and leaves it
                    ' open. The enclosing Using disposes it even if Fill throws.
                    scDalvenix.Open()
                    Using sqlCmd As New SqlCommand(strSQL, scDalvenix)
                        ' Allows the query 60 seconds instead of the SqlCommand default of 30; a
                        ' slower query fails with a timeout that the Catch below wraps.
                        sqlCmd.CommandTimeout = 60

                        ' The caller's SqlParameter objects are attached to this command as they
                        ' are. A SqlParameter already held by another command's collection cannot
                        ' be added again, so callers need fresh parameter objects for each call.
                        sqlCmd.Parameters.AddRange(aspParams)

                        Using sqlDap As New SqlDataAdapter(sqlCmd)
                            ' The return variable is set only after the connection is open and the
                            ' command is built. Any earlier failure leaves no result, because the
                            ' Catch below always throws.
                            GetDataSet = New clsDsProductCategory
                            ' Rows go into the dataset table named "ProductCategory", which Fill
                            ' creates if the dataset has no table of that name. A filter that
                            ' matches nothing still returns the dataset, not Nothing.
                            sqlDap.Fill(GetDataSet, "ProductCategory")
                        End Using
                    End Using
                    scDalvenix.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                ' Thread aborts are caught before the general handler so that they reach the
                ' caller as ThreadAbortException and not wrapped. Throw with no argument keeps the
                ' original stack trace.
                oTracer.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                ' Other failures reach this handler and are rethrown as ApplicationException with
                ' the original exception as InnerException. Examples include a connection that
                ' cannot open, a parameter name that is not a column, and a timeout.
                oTracer.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataSet: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>Get all matching records.</summary>
    ''' <param name="aspParams">Pairs of column name / value to use with the WHERE clause (joined with AND).</param>
    ''' <returns>A strongly typed dataset filled with data.</returns>
    ''' <remarks>To get all records, don't supply any parameter.</remarks>
    Friend Shared Function GetDataSetSort(strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsProductCategory
        ' Builds the same equality WHERE clause as GetDataSet and then always appends an ORDER BY.
        ' When strOrderBy is Nothing or "", "(SELECT NULL)" is used instead; SQL Server accepts it
        ' as an ORDER BY expression that imposes no particular order, so the statement stays valid
        ' without a sort column.
        Using oTracer As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim colConditions As New List(Of String)()

                ' Create basic select statement
                strSQL = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"

                ' Names without the leading '@' are rejected before the SQL text is built further,
                ' exactly as in GetDataSet.
                For Each parm In aspParams
                    If Not parm.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parm.ParameterName)
                    End If

                    colConditions.Add("[" & parm.ParameterName.Trim("@"c) & "] = " & parm.ParameterName)
                Next

                ' The WHERE clause has to come before the ORDER BY appended next. With one
                ' parameter "@ProductID" and strOrderBy "[ProductCategorySortOrder]", the text
                ' ends in " WHERE [ProductID] = @ProductID ORDER BY [ProductCategorySortOrder]".
                ' With strOrderBy "", it ends in " ORDER BY (SELECT NULL)".
                If colConditions.Count > 0 Then
                    strSQL &= " WHERE " & String.Join(" AND ", colConditions.ToArray)
                End If

                ' strOrderBy is appended as SQL text, not sent as a parameter. It must be a valid
                ' ORDER BY list, for example "[ProductCategorySortOrder],
                ' [fldProductCategoryDescription]".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Open and query table
                Using scDalvenix As New SqlConnection(g_strConnectionString)
                    ' The connection is opened here rather than by Fill, and it is closed before
                    ' the Using disposes it.
                    scDalvenix.Open()
                    Using sqlCmd As New SqlCommand(strSQL, scDalvenix)
                        sqlCmd.CommandTimeout = 60

                        ' Only the filter values travel as parameters; the ORDER BY text is
                        ' already part of strSQL.
                        sqlCmd.Parameters.AddRange(aspParams)

                        Using sqlDap As New SqlDataAdapter(sqlCmd)
                            GetDataSetSort = New clsDsProductCategory
                            ' Rows arrive in the order the ORDER BY gives. Filling the typed
                            ' dataset keeps that order in its table rows.
                            sqlDap.Fill(GetDataSetSort, "ProductCategory")
                        End Using
                    End Using
                    scDalvenix.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                ' Thread aborts are passed to the tracer and rethrown unwrapped, as in GetDataSet.
                oTracer.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                ' The wrapped message names GetDataSet, so the InnerException and stack trace are
                ' what tell this method's failures apart.
                oTracer.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataSet: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function
    ''' <summary>Get all matching records.</summary>
    ''' <param name="aspParams">Pairs of column name / value to use with the WHERE clause (joined with AND).</param>
    ''' <returns>A strongly typed dataset filled with data.</returns>
    ''' <remarks>To get all records, don't supply any parameter.</remarks>
    Friend Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsProductCategory
        ' String-valued parameters are compared with LIKE, so the caller supplies the wildcards.
        ' The value "Dr%" for "@fldProductCategoryDescription" matches descriptions starting with
        ' "Dr". All other values use "=", and conditions are still joined with AND.
        Using oTracer As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim colConditions As New List(Of String)()

                ' Create basic select statement
                strSQL = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"

                For Each parm In aspParams
                    If Not parm.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parm.ParameterName)
                    End If

                    ' The choice depends on the runtime type of Value, not on the parameter's
                    ' SqlDbType. A parameter whose Value is Nothing, DBNull.Value or a number gets
                    ' "=" even if its type is set to a string type.
                    If TypeOf parm.Value Is String Then
                        ' Example: "@ProductCategoryDescription" with value "%red%" becomes
                        ' "[ProductCategoryDescription] LIKE @ProductCategoryDescription",
                        ' matching any description that contains "red".
                        colConditions.Add("[" & parm.ParameterName.Trim("@"c) & "] LIKE " & parm.ParameterName)
                    Else
                        colConditions.Add("[" & parm.ParameterName.Trim("@"c) & "] = " & parm.ParameterName)
                    End If
                Next

                ' Mixed parameters combine freely. A string "@fldProductCategoryDescription" and
                ' an integer "@ProductID" give "... LIKE @fldProductCategoryDescription AND
                ' [ProductID] = @ProductID".
                If colConditions.Count > 0 Then
                    strSQL &= " WHERE " & String.Join(" AND ", colConditions.ToArray)
                End If

                ' Open and query table
                Using scDalvenix As New SqlConnection(g_strConnectionString)
                    scDalvenix.Open()
                    Using sqlCmd As New SqlCommand(strSQL, scDalvenix)
                        sqlCmd.CommandTimeout = 60

                        ' The same parameter objects that decided LIKE or "=" above now supply the
                        ' values the server compares against.
                        sqlCmd.Parameters.AddRange(aspParams)

                        Using sqlDap As New SqlDataAdapter(sqlCmd)
                            GetDataSetLike = New clsDsProductCategory
                            ' The number of rows returned depends on how broad the patterns are; a
                            ' lone "%" for a string column matches every non-null value in it.
                            sqlDap.Fill(GetDataSetLike, "ProductCategory")
                        End Using
                    End Using
                    scDalvenix.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                oTracer.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTracer.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataSet: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>Get all matching records.</summary>
    ''' <param name="aspParams">Pairs of column name / value to use with the WHERE clause (joined with AND).</param>
    ''' <returns>A strongly typed dataset filled with data.</returns>
    ''' <remarks>To get all records, don't supply any parameter.</remarks>
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsProductCategory
        ' Combines the LIKE-or-equals filter of GetDataSetLike with the ORDER BY handling of
        ' GetDataSetSort. For example, strOrderBy "[ProductCategorySortOrder]" and
        ' "@fldProductCategoryDescription" = "A%" returns the categories whose description starts
        ' with "A", sorted by that column.
        Using oTracer As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim colConditions As New List(Of String)()

                ' Create basic select statement
                strSQL = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"

                For Each parm In aspParams
                    If Not parm.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parm.ParameterName)
                    End If

                    ' String values use LIKE; every other value type, including Nothing, uses "=".
                    If TypeOf parm.Value Is String Then
                        colConditions.Add("[" & parm.ParameterName.Trim("@"c) & "] LIKE " & parm.ParameterName)
                    Else
                        colConditions.Add("[" & parm.ParameterName.Trim("@"c) & "] = " & parm.ParameterName)
                    End If
                Next

                If colConditions.Count > 0 Then
                    strSQL &= " WHERE " & String.Join(" AND ", colConditions.ToArray)
                End If

                ' strOrderBy is inserted into the SQL text unchanged, so it must be a valid ORDER
                ' BY list for this table. An empty or Nothing value becomes "(SELECT NULL)", so
                ' the statement still ends in a valid ORDER BY.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Open and query table
                Using scDalvenix As New SqlConnection(g_strConnectionString)
                    scDalvenix.Open()
                    Using sqlCmd As New SqlCommand(strSQL, scDalvenix)
                        sqlCmd.CommandTimeout = 60

                        ' Parameters are added after the SQL text is complete; the text only
                        ' refers to them by name.
                        sqlCmd.Parameters.AddRange(aspParams)

                        Using sqlDap As New SqlDataAdapter(sqlCmd)
                            GetDataSetLikeSort = New clsDsProductCategory
                            sqlDap.Fill(GetDataSetLikeSort, "ProductCategory")
                        End Using
                    End Using
                    scDalvenix.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                oTracer.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTracer.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataSet: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function
#End Region

#Region " Get specific record "

    ''' <summary>Get specific records.</summary>
    ''' <param name="lngfldProductCategoryID">Value that the column [fldProductCategoryID] must match.</param>
    ''' <returns>A strongly typed dataset filled with data.</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataSet(ByVal lngfldProductCategoryID As Long) As clsDsProductCategory
        ' This overload is chosen when a Long, or a value that widens to Long such as an Integer,
        ' is passed instead of SqlParameter objects. The WHERE clause is fixed to
        ' [fldProductCategoryID], so no name check is needed. No match returns a dataset with no
        ' rows.
        Using oTracer As New modPerformance.TraceObject
            Try
                Dim strSQL As String

                ' Create basic select statement
                strSQL = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory] WHERE [fldProductCategoryID] = @fldProductCategoryID"

                ' Open and query table
                Using scDalvenix As New SqlConnection(g_strConnectionString)
                    scDalvenix.Open()
                    Using sqlCmd As New SqlCommand(strSQL, scDalvenix)
                        sqlCmd.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the Long argument, which gives a
                        ' bigint parameter.
                        sqlCmd.Parameters.AddWithValue("@fldProductCategoryID", lngfldProductCategoryID)

                        Using sqlDap As New SqlDataAdapter(sqlCmd)
                            GetDataSet = New clsDsProductCategory
                            ' The dataset table holds every row whose [fldProductCategoryID]
                            ' equals the argument; the caller reads it from the "ProductCategory"
                            ' table.
                            sqlDap.Fill(GetDataSet, "ProductCategory")
                        End Using
                    End Using
                    scDalvenix.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                oTracer.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTracer.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataSet: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>Get specific records.</summary>
    ''' <param name="lngfldProductCategoryID">Value that the column [fldProductCategoryID] must match.</param>
    ''' <returns>A strongly typed dataset filled with data.</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetDataSetSort(strOrderBy As String, lngfldProductCategoryID As Long) As clsDsProductCategory
        ' Filters on a single [fldProductCategoryID] and appends the ORDER BY. The order only
        ' affects rows that share that ID. Nothing or "" for strOrderBy becomes "(SELECT NULL)",
        ' exactly as in the ParamArray overload.
        Using oTracer As New modPerformance.TraceObject
            Try
                Dim strSQL As String

                ' Create Select statement
                strSQL = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory] WHERE [fldProductCategoryID] = @fldProductCategoryID" & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Open and query table with the constructed DataSet.
                Using scDalvenix As New SqlConnection(g_strConnectionString)
                    scDalvenix.Open()
                    Using sqlCmd As New SqlCommand(strSQL, scDalvenix)
                        sqlCmd.CommandTimeout = 60
                        ' The ID travels as a parameter, while strOrderBy was concatenated into
                        ' the text above.
                        sqlCmd.Parameters.AddWithValue("@fldProductCategoryID", lngfldProductCategoryID)

                        Using sqlDap As New SqlDataAdapter(sqlCmd)
                            GetDataSetSort = New clsDsProductCategory
                            sqlDap.Fill(GetDataSetSort, "ProductCategory")
                        End Using
                    End Using
                    scDalvenix.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                oTracer.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTracer.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataSet: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>Get one specific record.</summary>
    ''' <param name="lngfldProductCategoryID">Value that the column [fldProductCategoryID] must match.</param>
    ''' <returns>A strongly typed dataset filled with data.</returns>
    ''' <remarks></remarks>
    Friend Shared Function GetRecord(lngfldProductCategoryID As Long) As clsDsProductCategory
        ' Runs the same ID query as GetDataSet(Long) and returns the whole typed dataset, not a
        ' single row. A missing ID gives an empty "ProductCategory" table, not Nothing. Failures
        ' are reported under the name GetRecord.
        Using oTracer As New modPerformance.TraceObject
            Try
                Dim strSQL As String

                ' Create basic select statement
                strSQL = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory] WHERE [fldProductCategoryID] = @fldProductCategoryID"

                ' Open and query table
                Using scDalvenix As New SqlConnection(g_strConnectionString)
                    scDalvenix.Open()
                    Using sqlCmd As New SqlCommand(strSQL, scDalvenix)
                        sqlCmd.CommandTimeout = 60
                        ' The bigint parameter name matches the placeholder in strSQL; if either
                        ' spelling changes, the query fails at execution.
                        sqlCmd.Parameters.AddWithValue("@fldProductCategoryID", lngfldProductCategoryID)

                        Using sqlDap As New SqlDataAdapter(sqlCmd)
                            GetRecord = New clsDsProductCategory
                            sqlDap.Fill(GetRecord, "ProductCategory")
                        End Using
                    End Using
                    scDalvenix.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                oTracer.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTracer.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetRecord: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>Get one specific record.</summary>
    ''' <param name="aspParams">Pairs of column name / value to use with the WHERE clause (joined with AND).</param>
    ''' <returns>A strongly typed dataset filled with data.</returns>
    ''' <remarks>To get all records, don't supply any parameter.</remarks>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsProductCategory
        ' Builds the same equality-only WHERE clause as GetDataSet(ParamArray). Nothing here
        ' limits the result to one row: a filter that matches several rows returns all of them,
        ' and no parameters returns the whole table.
        Using oTracer As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim colConditions As New List(Of String)()

                ' Create basic select statement
                strSQL = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"

                For Each parm In aspParams
                    If Not parm.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parm.ParameterName)
                    End If

                    ' Example: "@fldProductCategoryID" with value 7 becomes
                    ' "[fldProductCategoryID] = @fldProductCategoryID".
                    colConditions.Add("[" & parm.ParameterName.Trim("@"c) & "] = " & parm.ParameterName)
                Next

                If colConditions.Count > 0 Then
                    strSQL &= " WHERE " & String.Join(" AND ", colConditions.ToArray)
                End If

                ' Open and query table
                Using scDalvenix As New SqlConnection(g_strConnectionString)
                    scDalvenix.Open()
                    Using sqlCmd As New SqlCommand(strSQL, scDalvenix)
                        sqlCmd.CommandTimeout = 60

                        sqlCmd.Parameters.AddRange(aspParams)

                        Using sqlDap As New SqlDataAdapter(sqlCmd)
                            GetRecord = New clsDsProductCategory
                            ' An empty result is returned as a dataset with no rows; the caller
                            ' has to check the row count before reading.
                            sqlDap.Fill(GetRecord, "ProductCategory")
                        End Using
                    End Using
                    scDalvenix.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                oTracer.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTracer.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetRecord: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>Get one specific record.</summary>
    ''' <param name="aspParams">Pairs of column name / value to use with the WHERE clause (joined with AND).</param>
    ''' <returns>A strongly typed dataset filled with data.</returns>
    ''' <remarks>To get all records, don't supply any parameter.</remarks>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsProductCategory
        ' Uses the LIKE-or-equals filter of GetDataSetLike under the GetRecord name. A pattern
        ' such as "%" can match many rows, and all of them are returned in the dataset.
        Using oTracer As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim colConditions As New List(Of String)()

                ' Create basic select statement
                strSQL = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"

                For Each parm In aspParams
                    If Not parm.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parm.ParameterName)
                    End If

                    ' Only String values get LIKE, so a numeric ID passed as a String would also
                    ' be compared with LIKE.
                    If TypeOf parm.Value Is String Then
                        colConditions.Add("[" & parm.ParameterName.Trim("@"c) & "] LIKE " & parm.ParameterName)
                    Else
                        colConditions.Add("[" & parm.ParameterName.Trim("@"c) & "] = " & parm.ParameterName)
                    End If
                Next

                If colConditions.Count > 0 Then
                    strSQL &= " WHERE " & String.Join(" AND ", colConditions.ToArray)
                End If

                ' Open and query table
                Using scDalvenix As New SqlConnection(g_strConnectionString)
                    scDalvenix.Open()
                    Using sqlCmd As New SqlCommand(strSQL, scDalvenix)
                        sqlCmd.CommandTimeout = 60

                        sqlCmd.Parameters.AddRange(aspParams)

                        Using sqlDap As New SqlDataAdapter(sqlCmd)
                            GetRecordLike = New clsDsProductCategory
                            ' The dataset may hold zero, one or several rows, depending on how
                            ' many rows the patterns match.
                            sqlDap.Fill(GetRecordLike, "ProductCategory")
                        End Using
                    End Using
                    scDalvenix.Close()
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                oTracer.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTracer.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetRecord: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Has no WHERE and no ORDER BY, so it returns whichever row the server yields first, or
    ''' Nothing when the table is empty. It runs on the caller's connection and never opens or
    ''' closes it itself. Fill opens a closed connection and closes it again afterwards, and leaves
    ''' an already open one open.
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDrProductCategory
        Using oTracer As New modPerformance.TraceObject
            Try
                Dim strSQL As String

                ' Create basic select statement
                strSQL = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"

                ' Open and query table
                Using sqlCmd As New SqlCommand(strSQL, scConnection)
                    ' Only the command and adapter are disposed here; scConnection belongs to the
                    ' caller and stays usable after the call.
                    sqlCmd.CommandTimeout = 60

                    Using sqlDap As New SqlDataAdapter(sqlCmd)
                        Using dt As New clsDtProductCategory

                            ' Fill reads every row of the table into dt, even though at most one
                            ' row is returned.
                            sqlDap.Fill(dt)

                            ' When dt has no rows, control passes the End Using lines and the
                            ' function ends without a Return statement, so the caller gets
                            ' Nothing.
                            If dt.Rows.Count > 0 Then
                                ' The cast relies on the typed table creating clsDrProductCategory
                                ' rows. The returned row remains a row of dt, the table created in
                                ' this call.
                                Return CType(dt.Rows(0), clsDrProductCategory)
                            End If
                        End Using
                    End Using
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                oTracer.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTracer.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataRow: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>Get specific records.</summary>
    ''' <param name="aspParams">Pairs of column name / value to use with the WHERE clause (joined with AND).</param>
    ''' <returns>A data row filled with data or Nothing when no record was matched.</returns>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrProductCategory
        ' Applies the equality filter of GetDataSet(ParamArray) on the caller's connection and
        ' returns the first matching row, or Nothing when none match. With no parameters it
        ' returns the table's first row, like the overload above. Several matches still yield only
        ' one row, with no defined order among them.
        Using oTracer As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim colConditions As New List(Of String)

                ' Create basic select statement
                strSQL = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"

                For Each parm In aspParams
                    If Not parm.ParameterName.StartsWith("@"c) Then
                        ' Names are checked before the command touches the caller's connection.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parm.ParameterName)
                    End If

                    ' Example: "@ProductID" with value 3 becomes "[ProductID] = @ProductID", so
                    ' the first row with ProductID 3 is returned.
                    colConditions.Add("[" & parm.ParameterName.Trim("@"c) & "] = " & parm.ParameterName)
                Next

                If colConditions.Count > 0 Then
                    strSQL &= " WHERE " & String.Join(" AND ", colConditions.ToArray)
                End If

                ' Open and query table
                Using sqlCmd As New SqlCommand(strSQL, scConnection)
                    sqlCmd.CommandTimeout = 60
                    ' The parameters become part of this command's collection, so each call needs
                    ' its own SqlParameter objects.
                    sqlCmd.Parameters.AddRange(aspParams)

                    Using sqlDap As New SqlDataAdapter(sqlCmd)
                        Using dt As New clsDtProductCategory

                            ' Fill uses scConnection as passed: it opens it only if it is closed,
                            ' and closes it again afterwards in that case.
                            sqlDap.Fill(dt)

                            ' Zero matches skip the Return, and the function's result stays
                            ' Nothing.
                            If dt.Rows.Count > 0 Then
                                Return CType(dt.Rows(0), clsDrProductCategory)
                            End If
                        End Using
                    End Using
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                oTracer.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTracer.Exception(ex)
                Throw New ApplicationException("clsDbProductCategory.GetDataRow: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDrProductCategory
        Using oTracer As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim colConditions As New List(Of String)

                ' Create basic select statement
                strSQL = "SELECT [fldProductCategoryID], [fldProductCategoryDescription], [fldProductCategoryActive], [ProductCategoryForeColor], [ProductCategoryBackColor], [ProductCategorySortOrder], [ProductCategoryDescription], [ProductID], [ProductCategoryActive], [fldProductCategoryGroup] FROM [ProductCategory]"

                For Each parm In aspParams
                    If Not parm.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & parm.ParameterName)
                    End If

                    ' A String value gives a LIKE pattern; numbers, Nothing and DBNull.Value give
                    ' "=".
                    If TypeOf parm.Value Is String Then
                        colConditions.Add("[" & parm.ParameterName.Trim("@"c) & "] LIKE " & parm.ParameterName)
                    Else
                        colConditions.Add("[" & parm.ParameterName.Trim("@"c) & "] = " & parm.ParameterName)
                    End If
                Next

                If colConditions.Count > 0 Then
                    strSQL &= " WHERE " & String.Join(" AND ", colConditions.ToArray)
                End If

                ' Open and query table
                Using sqlCmd As New SqlCommand(strSQL, scConnection)
                    sqlCmd.CommandTimeout = 60
                    sqlCmd.Parameters.AddRange(aspParams)

                    Using sqlDap As New SqlDataAdapter(sqlCmd)
                        Using dt As New clsDtProductCategory

                            ' All matching rows are read into dt, and only the first is used
                            ' below.
                            sqlDap.Fill(dt)

                            If dt.Rows.Count > 0 Then
                                ' The returned row still belongs to dt. With no match, the
                                ' function ends without reaching a Return and yields Nothing.
                                Return CType(dt.Rows(0), clsDrProductCategory)
                            End If
                        End Using
                    End Using
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                oTracer.Exception(exThreadAbort)
                Throw
            Catch ex As Exception
                oTracer.Exception(ex)
                ' Failures here are reported with the GetDataRow name; the original exception
                ' stays available as InnerException.
                Throw New ApplicationException("clsDbProductCategory.GetDataRow: Error retrieving data from table ""ProductCategory"": " & ex.Message, ex)
            End Try
        End Using
    End Function
#End Region

#End Region

#End Region

#Region " Friend methods "

#End Region

#Region " Private methods "

#End Region

#Region " Event handlers "

#End Region

End Class

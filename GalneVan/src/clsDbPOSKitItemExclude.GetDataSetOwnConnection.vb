' Reads rows of the POSKitItemExclude table from SQL Server into new typed tables or datasets.
' Each method opens its own connection from g_strConnectionString, builds one SELECT with the same
' six columns, runs it with a five-second timeout, and fills a new object that it hands to the
' caller. The parameter-array methods turn each SqlParameter's name into a column name and use the
' parameter as the value, joining the conditions with AND. The Guid methods filter on the key
' column alone, and the Sort variants append the caller's text as the ORDER BY clause. Any failure
' is passed to a TraceObject and surfaces as an ApplicationException, except thread aborts, which
' are rethrown unchanged.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPOSKitItemExclude
    ''' <summary>
    ''' Returns a typed table filtered by any number of named parameters. A string value becomes a
    ''' LIKE pattern and any other value an equality test. With no parameters there is no WHERE
    ''' clause, so every row is returned.
    ''' </summary>
    Friend Overloads Shared Function GetDataTableLike(ByVal ParamArray aspParams() As SqlParameter) As clsDtPOSKitItemExclude
        ' The trace object spans the whole call and is disposed after the Return, on both the
        ' success path and the exception path.
        Using ptoThis As New TraceObject()
            ' Assigned only inside the adapter block. Every failure before that point leaves
            ' through a Throw, so the Return below only runs once the table has been created and
            ' filled.
            Dim dtThis As clsDtPOSKitItemExclude
            'Standard error-handling block
            Try
                'Write the SQL string
                Dim strSQL As String
                ' Holds one SQL condition per parameter, in the order given. They are joined with
                ' AND below, so a row must satisfy all of them.
                Dim aslstSQLParams As New List(Of String)
                ' Lists the same six columns in the same order as every other method here, so any
                ' method's result fits the same typed table or dataset.
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
                'Iterate through the parameters
                For Each ptoParam As SqlParameter In aspParams
                    'Check if param is NOT supplied with a '@'
                    If Not ptoParam.ParameterName.StartsWith("@"c) Then
                        'Not supplied with leading @ - throw error
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & ptoParam.ParameterName)
                    Else
                        ' The choice depends on the runtime type of Value, not on SqlDbType. A
                        ' parameter whose Value is Nothing or DBNull is not a String, so it takes
                        ' the equality branch.
                        If TypeOf ptoParam.Value Is String Then
                            ' Trim strips the '@' to get the column name, so "@ProductCode" with
                            ' value "AB%" gives "[ProductCode] LIKE @ProductCode". Wildcards must
                            ' already be in the value, because no '%' is added here. The column
                            ' name is taken from the parameter name, so the name must match a
                            ' column.
                            aslstSQLParams.Add("["c & ptoParam.ParameterName.Trim("@"c) & "] LIKE " & ptoParam.ParameterName)
                        Else
                            ' A Guid, Boolean or date value gives an exact match, for example
                            ' "[POSKitItemID] = @POSKitItemID".
                            aslstSQLParams.Add("["c & ptoParam.ParameterName.Trim("@"c) & "] = " & ptoParam.ParameterName)
                        End If
                    End If
                Next
                'Add the parameter to the query
                If aslstSQLParams.Count > 0 Then
                    ' Two parameters give " WHERE [ProductCode] LIKE @ProductCode AND
                    ' [POSKitItemExcludeIsActive] = @POSKitItemExcludeIsActive". When there are no
                    ' parameters this step is skipped.
                    strSQL &= " WHERE " & Join(aslstSQLParams.ToArray, " AND ")
                End If
                'Build connection
                Using ptoConn As New SqlConnection(g_strConnectionString)
                    ' The connection is opened before Fill, so Fill leaves it open and the
                    ' explicit Close below ends it. The Using block also disposes it if Fill
                    ' throws.
                    ptoConn.Open()
                    'Create SQL command
                    Using ptoCmd As New SqlCommand(strSQL, ptoConn)
                        ' Timeout is in seconds. A query running longer than five seconds raises a
                        ' SqlException, which the general Catch wraps.
                        ptoCmd.CommandTimeout = 5
                        'Add named parameters
                        ptoCmd.Parameters.AddRange(aspParams)
                        'Build adapter (ie. data reader)
                        Using ptoAdaptor As New SqlDataAdapter(ptoCmd)
                            ' A new table is created on every call, so callers never share rows
                            ' between calls.
                            dtThis = New clsDtPOSKitItemExclude
                            ' Fill adds one row per result row. A query that matches nothing
                            ' returns an empty table, not Nothing.
                            ptoAdaptor.Fill(DirectCast(dtThis, DataTable))
                        End Using
                    End Using
                    ' On the normal path the connection is closed here, before End Using disposes
                    ' it.
                    ptoConn.Close()
                End Using
            Catch ptaEx As Threading.ThreadAbortException
                ' The abort is handled separately so it propagates as itself instead of being
                ' wrapped in an ApplicationException like other errors.
                ptoThis.Exception(ptaEx)
                ' A bare Throw keeps the original stack trace.
                Throw
            Catch ptoEx As Exception
                'Error occured retrieving recordset - record exception and throw new error
                ptoThis.Exception(ptoEx)
                ' The database error text is copied into the message, and the original exception
                ' is kept as InnerException for callers that need the SqlException details.
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataTable: Error retrieving data from table ""POSKitItemExclude"": " & ptoEx.Message, ptoEx)
            End Try
            'Return the data table
            Return dtThis
        End Using
    End Function

    ''' <summary>
    ''' Same filtering as GetDataTableLike, plus an ORDER BY built from strOrderBy. The sort text is
    ''' required: with no parameters the query still gets " ORDER BY " followed by whatever was
    ''' passed.
    ''' </summary>
    Friend Overloads Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDtPOSKitItemExclude
        Using ptoThis As New TraceObject()
            Dim dtThis As clsDtPOSKitItemExclude
            Try
                Dim strSQL As String
                Dim aslstSQLParams As New List(Of String)

                ' The column list matches the other methods so the typed table's columns line up.
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"

                For Each ptoParam As SqlParameter In aspParams
                    If Not ptoParam.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & ptoParam.ParameterName)
                    Else
                        ' String values become LIKE patterns and other values become equality
                        ' tests, as in GetDataTableLike.
                        If TypeOf ptoParam.Value Is String Then
                            aslstSQLParams.Add("["c & ptoParam.ParameterName.Trim("@"c) & "] LIKE " & ptoParam.ParameterName)
                        Else
                            aslstSQLParams.Add("["c & ptoParam.ParameterName.Trim("@"c) & "] = " & ptoParam.ParameterName)
                        End If
                    End If
                Next

                If aslstSQLParams.Count > 0 Then
                    ' Conditions are joined with AND, so every parameter narrows the result.
                    strSQL &= " WHERE " & Join(aslstSQLParams.ToArray, " AND ")
                End If

                ' ORDER BY is added after WHERE because SQL requires that order. The text goes in
                ' as given, so "[ProductCode] DESC" sorts by product code descending. An empty
                ' string leaves a bare "ORDER BY", which the server rejects, and that error is
                ' wrapped below.
                strSQL &= " ORDER BY " & strOrderBy

                Using ptoConn As New SqlConnection(g_strConnectionString)
                    ptoConn.Open()
                    Using ptoCmd As New SqlCommand(strSQL, ptoConn)
                        ' Same five-second limit as the other queries.
                        ptoCmd.CommandTimeout = 5
                        ' The caller's own SqlParameter objects are attached to this command.
                        ' ADO.NET does not allow one parameter object in two command collections
                        ' at once.
                        ptoCmd.Parameters.AddRange(aspParams)
                        Using ptoAdaptor As New SqlDataAdapter(ptoCmd)
                            dtThis = New clsDtPOSKitItemExclude
                            ' Fill loads the rows into the new typed table, so the caller gets
                            ' rows even when only some columns match its filters.
                            ptoAdaptor.Fill(DirectCast(dtThis, DataTable))
                        End Using
                    End Using
                    ' On the normal path the connection is closed here, before End Using disposes
                    ' it.
                    ptoConn.Close()
                End Using

            Catch ptaEx As Threading.ThreadAbortException
                ' The abort is recorded and rethrown unchanged, separately from the wrapping path.
                ptoThis.Exception(ptaEx)
                Throw
            Catch ptoEx As Exception
                ptoThis.Exception(ptoEx)
                ' The wrapped error keeps the original exception as its inner exception.
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataTable: Error retrieving data from table ""POSKitItemExclude"": " & ptoEx.Message, ptoEx)
            End Try
            Return dtThis
        End Using
    End Function

    'Overload 1 - Retrieve data table using simple qualifiers
    Friend Overloads Shared Function GetDataTable(ByVal guidPOSKitItemExcludeID As Guid) As clsDtPOSKitItemExclude
        ' Fetches the rows whose POSKitItemExcludeID equals the given Guid, into a typed table. If
        ' nothing matches, the table is empty.
        Using ptoThis As New TraceObject()
            ' Assigned only once the adapter block runs. Failures leave through a Throw, so the
            ' value is never returned unset.
            Dim dtThis As clsDtPOSKitItemExclude
            'Standard error-handling block
            Try
                'Write the SQL string
                Dim strSQL As String
                ' The key value is always sent as a parameter, so only the fixed text
                ' "@POSKitItemExcludeID" is part of the SQL.
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]" _
                    & " WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID"
                'Build connection
                Using ptoConn As New SqlConnection(g_strConnectionString)
                    ' The connection is opened explicitly, so Fill leaves it open until the Close
                    ' below.
                    ptoConn.Open()
                    'Create SQL command
                    Using ptoCmd As New SqlCommand(strSQL, ptoConn)
                        ' The five-second timeout applies to this single-key lookup too.
                        ptoCmd.CommandTimeout = 5
                        'Add named parameters
                        ptoCmd.Parameters.AddWithValue("@POSKitItemExcludeID", guidPOSKitItemExcludeID)
                        'Build adapter (ie. data reader)
                        Using ptoAdaptor As New SqlDataAdapter(ptoCmd)
                            ' A new table is created on each call.
                            dtThis = New clsDtPOSKitItemExclude
                            'Fill the adaptor with the command results
                            ptoAdaptor.Fill(DirectCast(dtThis, DataTable))
                        End Using
                    End Using
                    ' Closed explicitly, with End Using as the fallback on failure.
                    ptoConn.Close()
                End Using
            Catch ptaEx As Threading.ThreadAbortException
                ' A thread abort is recorded, then rethrown as is.
                ptoThis.Exception(ptaEx)
                ' A bare Throw keeps the abort's original stack.
                Throw

            Catch ptoEx As Exception
                'Error occured retrieving recordset - record exception and throw new error
                ptoThis.Exception(ptoEx)
                ' Other errors are wrapped with the table name, and the original exception is kept
                ' as the inner exception.
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataTable: Error retrieving data from table ""POSKitItemExclude"": " & ptoEx.Message, ptoEx)
            End Try
            'Return the request table
            Return dtThis
        End Using
    End Function

    ''' <summary>
    ''' Key lookup like GetDataTable(Guid), with strOrderBy appended as the sort clause. The
    ''' parameter order puts the sort text first.
    ''' </summary>
    Friend Overloads Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal guidPOSKitItemExcludeID As Guid) As clsDtPOSKitItemExclude
        ' The trace scope covers the whole call, including the Return.
        Using ptoThis As New TraceObject()
            Dim dtThis As clsDtPOSKitItemExclude
            Try
                Dim strSQL As String
                ' The key filter comes before the ORDER BY text. The sort text goes in as given,
                ' so it must be a valid SQL ordering expression.
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]" _
                    & " WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID" _
                    & " ORDER BY " & strOrderBy

                Using ptoConn As New SqlConnection(g_strConnectionString)
                    ' Opened before Fill, so Fill does not close it.
                    ptoConn.Open()
                    Using ptoCmd As New SqlCommand(strSQL, ptoConn)
                        ' Five-second command timeout.
                        ptoCmd.CommandTimeout = 5
                        ' AddWithValue infers the parameter type from the Guid value.
                        ptoCmd.Parameters.AddWithValue("@POSKitItemExcludeID", guidPOSKitItemExcludeID)
                        Using ptoAdaptor As New SqlDataAdapter(ptoCmd)
                            ' A new typed table is created for each call.
                            dtThis = New clsDtPOSKitItemExclude
                            ptoAdaptor.Fill(DirectCast(dtThis, DataTable))
                        End Using
                    End Using
                    ' Closed here; End Using disposes it in every case.
                    ptoConn.Close()
                End Using

            Catch ptaEx As Threading.ThreadAbortException
                ' The abort is passed to the trace object and rethrown unchanged.
                ptoThis.Exception(ptaEx)
                Throw
            Catch ptoEx As Exception
                ptoThis.Exception(ptoEx)
                ' Other failures are wrapped, and the original is kept as InnerException.
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataTable: Error retrieving data from table ""POSKitItemExclude"": " & ptoEx.Message, ptoEx)
            End Try
            Return dtThis
        End Using
    End Function

    'Overload 2 - Return a complete data set of all records
    Friend Overloads Shared Function GetDataSet() As clsDsPOSKitItemExclude
        ' Returns every row of the table, with no filter, in a new typed dataset.
        Using ptoThis As New TraceObject()
            ' Set only inside the adapter block. Errors leave through a Throw, so an unset value
            ' is never returned.
            Dim dsThis As clsDsPOSKitItemExclude
            'Standard error-handling block
            Try
                'Write the SQL string
                Dim strSQL As String
                ' No WHERE clause, so the result is every row, in whatever order the server
                ' returns them.
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
                'Build connection
                Using ptoConn As New SqlConnection(g_strConnectionString)
                    ' Opened before Fill, so the connection stays open until Close.
                    ptoConn.Open()
                    'Create SQL command
                    Using ptoCmd As New SqlCommand(strSQL, ptoConn)
                        ' A full-table read must finish within five seconds or it fails with a
                        ' wrapped SqlException.
                        ptoCmd.CommandTimeout = 5
                        'Build adapter (ie. data reader)
                        Using ptoAdaptor As New SqlDataAdapter(ptoCmd)
                            ' Fill is given the name "POSKitItemExclude", so the rows go into the
                            ' dataset table of that name. If the dataset has no such table, the
                            ' adapter creates one.
                            dsThis = New clsDsPOSKitItemExclude
                            'Fill the adaptor with the command results
                            ptoAdaptor.Fill(dsThis, "POSKitItemExclude")
                        End Using
                    End Using
                    ' Closed here; the Using also disposes it if Fill throws.
                    ptoConn.Close()
                End Using
            Catch ptaEx As Threading.ThreadAbortException
                ' A thread abort is recorded and rethrown without wrapping.
                ptoThis.Exception(ptaEx)
                Throw

            Catch ptoEx As Exception
                'Error occured retrieving recordset - record exception and throw new error
                ptoThis.Exception(ptoEx)
                ' Other errors are wrapped, and the original is kept as InnerException.
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataSet: Error retrieving data from table ""POSKitItemExclude"": " & ptoEx.Message, ptoEx)
            End Try
            'Return the request table
            Return dsThis
        End Using
    End Function

    ''' <summary>
    ''' Every row of the table, sorted by the caller's ORDER BY text, in a new typed dataset.
    ''' </summary>
    Friend Overloads Shared Function GetDataSetSort(ByVal strOrderBy As String) As clsDsPOSKitItemExclude
        ' The trace scope spans the whole call.
        Using ptoThis As New TraceObject()
            Dim dsThis As clsDsPOSKitItemExclude
            Try
                Dim strSQL As String
                ' The sort text follows the FROM clause directly, because there is no filter.
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]" _
                    & " ORDER BY " & strOrderBy

                Using ptoConn As New SqlConnection(g_strConnectionString)
                    ' Opened explicitly before Fill.
                    ptoConn.Open()
                    Using ptoCmd As New SqlCommand(strSQL, ptoConn)
                        ' Five-second command timeout.
                        ptoCmd.CommandTimeout = 5
                        Using ptoAdaptor As New SqlDataAdapter(ptoCmd)
                            ' A new dataset is created for each call.
                            dsThis = New clsDsPOSKitItemExclude
                            ' Rows go into the dataset table named "POSKitItemExclude", in the
                            ' requested order.
                            ptoAdaptor.Fill(dsThis, "POSKitItemExclude")
                        End Using
                    End Using
                    ' Closed here, with End Using as the fallback.
                    ptoConn.Close()
                End Using

            Catch ptaEx As Threading.ThreadAbortException
                ' The abort is recorded and rethrown unchanged.
                ptoThis.Exception(ptaEx)
                Throw
            Catch ptoEx As Exception
                ptoThis.Exception(ptoEx)
                ' Failures are wrapped with the table name, and the original is kept as
                ' InnerException.
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataSet: Error retrieving data from table ""POSKitItemExclude"": " & ptoEx.Message, ptoEx)
            End Try
            Return dsThis
        End Using
    End Function

    ''' <summary>
    ''' Filters by named parameters using equality only, even for strings. So a value of "AB%"
    ''' matches only the literal text "AB%", unlike GetDataSetLike.
    ''' </summary>
    Friend Overloads Shared Function GetDataSet(ByVal ParamArray aspParams() As SqlParameter) As clsDsPOSKitItemExclude
        ' The trace scope covers the whole call.
        Using ptoThis As New TraceObject()
            Dim dsThis As clsDsPOSKitItemExclude
            Try
                Dim strSQL As String
                ' One condition per parameter, joined with AND below.
                Dim aslstSQLParams As New List(Of String)
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
                For Each ptoParam As SqlParameter In aspParams
                    If Not ptoParam.ParameterName.StartsWith("@"c) Then
                        ' A name without a leading '@' stops the call before any connection is
                        ' opened. The generic Catch then wraps this exception too.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & ptoParam.ParameterName)
                    End If
                    ' "@POSKitItemID" gives "[POSKitItemID] = @POSKitItemID". The column comes
                    ' from the parameter name, so it must match a column.
                    aslstSQLParams.Add("["c & ptoParam.ParameterName.Trim("@"c) & "] = " & ptoParam.ParameterName)
                Next
                If aslstSQLParams.Count > 0 Then
                    ' With no parameters there is no WHERE clause, and every row is returned.
                    strSQL &= " WHERE " & Join(aslstSQLParams.ToArray, " AND ")
                End If

                Using ptoConn As New SqlConnection(g_strConnectionString)
                    ' Opened before Fill, so the connection stays open until Close.
                    ptoConn.Open()
                    Using ptoCmd As New SqlCommand(strSQL, ptoConn)
                        ' Five-second command timeout.
                        ptoCmd.CommandTimeout = 5
                        ' The caller's parameter objects supply the values for the placeholders
                        ' built above.
                        ptoCmd.Parameters.AddRange(aspParams)
                        Using ptoAdaptor As New SqlDataAdapter(ptoCmd)
                            dsThis = New clsDsPOSKitItemExclude
                            ' Matching rows go into the dataset table named "POSKitItemExclude".
                            ptoAdaptor.Fill(dsThis, "POSKitItemExclude")
                        End Using
                    End Using
                    ' Closed here; End Using disposes it on every path.
                    ptoConn.Close()
                End Using

            Catch ptaEx As Threading.ThreadAbortException
                ' A thread abort is recorded and rethrown without wrapping.
                ptoThis.Exception(ptaEx)
                Throw
            Catch ptoEx As Exception
                ptoThis.Exception(ptoEx)
                ' Other failures are wrapped, and the original is kept as InnerException.
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataSet: Error retrieving data from table ""POSKitItemExclude"": " & ptoEx.Message, ptoEx)
            End Try
            Return dsThis
        End Using
    End Function

    ''' <summary>
    ''' Equality filtering by named parameters, like GetDataSet(ParamArray), plus the caller's ORDER
    ''' BY text. The sort argument comes first because a ParamArray must be last.
    ''' </summary>
    Friend Overloads Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsPOSKitItemExclude
        Using ptoThis As New TraceObject()
            Dim dsThis As clsDsPOSKitItemExclude
            Try
                Dim strSQL As String
                ' One condition per parameter, joined with AND.
                Dim aslstSQLParams As New List(Of String)
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
                For Each ptoParam As SqlParameter In aspParams
                    If Not ptoParam.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & ptoParam.ParameterName)
                    End If
                    ' Every parameter becomes an exact match, whatever its value type.
                    aslstSQLParams.Add("["c & ptoParam.ParameterName.Trim("@"c) & "] = " & ptoParam.ParameterName)
                Next
                If aslstSQLParams.Count > 0 Then
                    ' Skipped when no parameters are given, so all rows are sorted and returned.
                    strSQL &= " WHERE " & Join(aslstSQLParams.ToArray, " AND ")
                End If

                ' The sort text is appended after the WHERE clause, or straight after FROM when
                ' there is no WHERE clause.
                strSQL &= " ORDER BY " & strOrderBy

                Using ptoConn As New SqlConnection(g_strConnectionString)
                    ptoConn.Open()
                    Using ptoCmd As New SqlCommand(strSQL, ptoConn)
                        ' Five-second command timeout.
                        ptoCmd.CommandTimeout = 5
                        ' The caller's parameters are attached to this command.
                        ptoCmd.Parameters.AddRange(aspParams)
                        Using ptoAdaptor As New SqlDataAdapter(ptoCmd)
                            dsThis = New clsDsPOSKitItemExclude
                            ' Sorted rows go into the dataset table named "POSKitItemExclude".
                            ptoAdaptor.Fill(dsThis, "POSKitItemExclude")
                        End Using
                    End Using
                    ' Closed here; End Using disposes it in every case.
                    ptoConn.Close()
                End Using

            Catch ptaEx As Threading.ThreadAbortException
                ' A thread abort is recorded and rethrown as is.
                ptoThis.Exception(ptaEx)
                Throw
            Catch ptoEx As Exception
                ptoThis.Exception(ptoEx)
                ' Other failures are wrapped, and the original is kept as InnerException.
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataSet: Error retrieving data from table ""POSKitItemExclude"": " & ptoEx.Message, ptoEx)
            End Try
            Return dsThis
        End Using
    End Function

    ''' <summary>
    ''' The dataset form of GetDataTableLike. String values become LIKE patterns and other values
    ''' become exact matches, all joined with AND.
    ''' </summary>
    Friend Overloads Shared Function GetDataSetLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPOSKitItemExclude
        Using ptoThis As New TraceObject()
            Dim dsThis As clsDsPOSKitItemExclude
            Try
                Dim strSQL As String
                ' Holds the conditions in the order the parameters were passed.
                Dim aslstSQLParams As New List(Of String)
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
                For Each ptoParam As SqlParameter In aspParams
                    If Not ptoParam.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & ptoParam.ParameterName)
                    Else
                        ' Only a String value gives LIKE. A parameter holding Nothing falls to the
                        ' equality branch.
                        If TypeOf ptoParam.Value Is String Then
                            ' "@ProductCode" with value "%X" gives "[ProductCode] LIKE
                            ' @ProductCode", which matches codes ending in X.
                            aslstSQLParams.Add("["c & ptoParam.ParameterName.Trim("@"c) & "] LIKE " & ptoParam.ParameterName)
                        Else
                            aslstSQLParams.Add("["c & ptoParam.ParameterName.Trim("@"c) & "] = " & ptoParam.ParameterName)
                        End If
                    End If
                Next
                If aslstSQLParams.Count > 0 Then
                    ' An empty parameter array leaves the query unfiltered.
                    strSQL &= " WHERE " & Join(aslstSQLParams.ToArray, " AND ")
                End If

                Using ptoConn As New SqlConnection(g_strConnectionString)
                    ptoConn.Open()
                    Using ptoCmd As New SqlCommand(strSQL, ptoConn)
                        ' Five-second command timeout.
                        ptoCmd.CommandTimeout = 5
                        ' The same parameter objects used to build the text supply the values.
                        ptoCmd.Parameters.AddRange(aspParams)
                        Using ptoAdaptor As New SqlDataAdapter(ptoCmd)
                            dsThis = New clsDsPOSKitItemExclude
                            ' Rows go into the dataset table named "POSKitItemExclude".
                            ptoAdaptor.Fill(dsThis, "POSKitItemExclude")
                        End Using
                    End Using
                    ' Closed here; End Using disposes it on failure.
                    ptoConn.Close()
                End Using

            Catch ptaEx As Threading.ThreadAbortException
                ' A thread abort is recorded and rethrown unwrapped.
                ptoThis.Exception(ptaEx)
                Throw
            Catch ptoEx As Exception
                ptoThis.Exception(ptoEx)
                ' Other failures are wrapped, and the original is kept as InnerException.
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataSet: Error retrieving data from table ""POSKitItemExclude"": " & ptoEx.Message, ptoEx)
            End Try
            Return dsThis
        End Using
    End Function

    ''' <summary>
    ''' LIKE-or-equality filtering as in GetDataSetLike, followed by the caller's ORDER BY text.
    ''' </summary>
    Friend Overloads Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsPOSKitItemExclude
        Using ptoThis As New TraceObject()
            Dim dsThis As clsDsPOSKitItemExclude
            Try
                Dim strSQL As String
                Dim aslstSQLParams As New List(Of String)
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]"
                For Each ptoParam As SqlParameter In aspParams
                    If Not ptoParam.ParameterName.StartsWith("@"c) Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & ptoParam.ParameterName)
                    Else
                        ' The branch depends on Value's runtime type: strings are patterns and
                        ' everything else is exact.
                        If TypeOf ptoParam.Value Is String Then
                            aslstSQLParams.Add("["c & ptoParam.ParameterName.Trim("@"c) & "] LIKE " & ptoParam.ParameterName)
                        Else
                            aslstSQLParams.Add("["c & ptoParam.ParameterName.Trim("@"c) & "] = " & ptoParam.ParameterName)
                        End If
                    End If
                Next
                If aslstSQLParams.Count > 0 Then
                    ' Conditions are joined with AND before sorting.
                    strSQL &= " WHERE " & Join(aslstSQLParams.ToArray, " AND ")
                End If
                ' ORDER BY must come after WHERE, so it is appended last.
                strSQL &= " ORDER BY " & strOrderBy

                Using ptoConn As New SqlConnection(g_strConnectionString)
                    ptoConn.Open()
                    Using ptoCmd As New SqlCommand(strSQL, ptoConn)
                        ' Five-second command timeout.
                        ptoCmd.CommandTimeout = 5
                        ' The caller's parameters are attached to this command.
                        ptoCmd.Parameters.AddRange(aspParams)
                        Using ptoAdaptor As New SqlDataAdapter(ptoCmd)
                            dsThis = New clsDsPOSKitItemExclude
                            ' Rows go into the dataset table named "POSKitItemExclude", in the
                            ' requested order.
                            ptoAdaptor.Fill(dsThis, "POSKitItemExclude")
                        End Using
                    End Using
                    ' Closed here; End Using disposes it in every case.
                    ptoConn.Close()
                End Using

            Catch ptaEx As Threading.ThreadAbortException
                ' A thread abort is recorded and rethrown as is.
                ptoThis.Exception(ptaEx)
                Throw
            Catch ptoEx As Exception
                ptoThis.Exception(ptoEx)
                ' Other failures are wrapped, and the original is kept as InnerException.
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataSet: Error retrieving data from table ""POSKitItemExclude"": " & ptoEx.Message, ptoEx)
            End Try
            Return dsThis
        End Using
    End Function

    'Overload 3 - Return a complete data set
    Friend Overloads Shared Function GetDataSet(ByVal guidPOSKitItemExcludeID As Guid) As clsDsPOSKitItemExclude
        ' The rows whose POSKitItemExcludeID equals the given Guid, returned as a typed dataset
        ' rather than a table.
        Using ptoThis As New TraceObject()
            Dim dsThis As clsDsPOSKitItemExclude
            'Standard error-handling block
            Try
                'Write the SQL string
                Dim strSQL As String
                ' The filter is on the key column only, and the value is sent as a parameter.
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]" _
                    & " WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID"
                'Build connection
                Using ptoConn As New SqlConnection(g_strConnectionString)
                    ' Opened before Fill, so it stays open until Close.
                    ptoConn.Open()
                    'Create SQL command
                    Using ptoCmd As New SqlCommand(strSQL, ptoConn)
                        ' Five-second command timeout.
                        ptoCmd.CommandTimeout = 5
                        'Add named parameters
                        ptoCmd.Parameters.AddWithValue("@POSKitItemExcludeID", guidPOSKitItemExcludeID)
                        'Build adapter (ie. data reader)
                        Using ptoAdaptor As New SqlDataAdapter(ptoCmd)
                            ' A new dataset is created per call. If no row matches, its table
                            ' holds zero rows.
                            dsThis = New clsDsPOSKitItemExclude
                            'Fill the adaptor with the command results
                            ptoAdaptor.Fill(dsThis, "POSKitItemExclude")
                        End Using
                    End Using
                    ' Closed here; End Using disposes it on failure.
                    ptoConn.Close()
                End Using
            Catch ptaEx As Threading.ThreadAbortException
                ' A thread abort is recorded and rethrown unchanged.
                ptoThis.Exception(ptaEx)
                Throw

            Catch ptoEx As Exception
                'Error occured retrieving recordset - record exception and throw new error
                ptoThis.Exception(ptoEx)
                ' Other failures are wrapped, and the original is kept as InnerException.
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataSet: Error retrieving data from table ""POSKitItemExclude"": " & ptoEx.Message, ptoEx)
            End Try
            'Return the request table
            Return dsThis
        End Using
    End Function

    'Overload - Return a complete data set
    Friend Overloads Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal guidPOSKitItemExcludeID As Guid) As clsDsPOSKitItemExclude
        ' Key lookup into a dataset, like GetDataSet(Guid), with the caller's ORDER BY text
        ' appended.
        Using ptoThis As New TraceObject()
            Dim dsThis As clsDsPOSKitItemExclude
            Try
                'Write the SQL string
                Dim strSQL As String
                ' The key filter comes first, then the sort text as given.
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]" _
                    & " WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID" _
                    & " ORDER BY " & strOrderBy

                'Build connection
                Using ptoConn As New SqlConnection(g_strConnectionString)
                    ' Opened before Fill.
                    ptoConn.Open()
                    'Create SQL command
                    Using ptoCmd As New SqlCommand(strSQL, ptoConn)
                        ' Five-second command timeout.
                        ptoCmd.CommandTimeout = 5
                        'Add named parameters
                        ptoCmd.Parameters.AddWithValue("@POSKitItemExcludeID", guidPOSKitItemExcludeID)
                        'Build adapter (ie. data reader)
                        Using ptoAdaptor As New SqlDataAdapter(ptoCmd)
                            ' A new dataset is created for each call.
                            dsThis = New clsDsPOSKitItemExclude
                            'Fill the adaptor with the command results
                            ptoAdaptor.Fill(dsThis, "POSKitItemExclude")
                        End Using
                    End Using
                    ' Closed here; End Using disposes it in every case.
                    ptoConn.Close()
                End Using

            Catch ptaEx As Threading.ThreadAbortException
                ' A thread abort is recorded and rethrown unwrapped.
                ptoThis.Exception(ptaEx)
                Throw

            Catch ptoEx As Exception
                'Error occured retrieving recordset - record exception and throw new error
                ptoThis.Exception(ptoEx)
                ' Other failures are wrapped, and the original is kept as InnerException.
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetDataSet: Error retrieving data from table ""POSKitItemExclude"": " & ptoEx.Message, ptoEx)
            End Try
            'Return the request table
            Return dsThis
        End Using
    End Function


    ''' <summary>
    ''' Runs the same key query as GetDataSet(Guid) and also returns a dataset. The only difference
    ''' is the method name in its error message.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal guidPOSKitItemExcludeID As Guid) As clsDsPOSKitItemExclude
        Using ptoThis As New TraceObject()
            Dim dsThis As clsDsPOSKitItemExclude
            'Standard error-handling block
            Try
                'Write the SQL string
                Dim strSQL As String
                ' The filter is on the key column, so at most the rows with that key are returned.
                strSQL = "SELECT [POSKitItemExcludeID], [POSKitItemID], [ProductCode], [POSKitItemExcludeIsActive], [POSKitItemExcludeCreated], [POSKitItemExcludeModified] FROM [POSKitItemExclude]" _
                    & " WHERE [POSKitItemExcludeID] = @POSKitItemExcludeID"
                'Build connection
                Using ptoConn As New SqlConnection(g_strConnectionString)
                    ' Opened before Fill, so it stays open until Close.
                    ptoConn.Open()
                    'Create SQL command
                    Using ptoCmd As New SqlCommand(strSQL, ptoConn)
                        ' Five-second command timeout.
                        ptoCmd.CommandTimeout = 5
                        'Add named parameters
                        ptoCmd.Parameters.AddWithValue("@POSKitItemExcludeID", guidPOSKitItemExcludeID)
                        'Build adapter (ie. data reader)
                        Using ptoAdaptor As New SqlDataAdapter(ptoCmd)
                            ' A new dataset is created per call. A missing key gives an empty
                            ' table, not Nothing.
                            dsThis = New clsDsPOSKitItemExclude
                            'Fill the adaptor with the command results
                            ptoAdaptor.Fill(dsThis, "POSKitItemExclude")
                        End Using
                    End Using
                    ' Closed here; End Using disposes it on failure.
                    ptoConn.Close()
                End Using
            Catch ptaEx As Threading.ThreadAbortException
                ptoThis.Exception(ptaEx)
                ' A thread abort is rethrown with its original stack.
                Throw

            Catch ptoEx As Exception
                'Error occured retrieving recordset - record exception and throw new error
                ptoThis.Exception(ptoEx)
                ' The wrapped message names GetRecord, so callers can tell this lookup apart from
                ' the others.
                Throw New ApplicationException("clsDbPOSKitItemExclude.GetRecord: Error retrieving data from table ""POSKitItemExclude"": " & ptoEx.Message, ptoEx)
            End Try
            'Return the request table
            Return dsThis
        End Using
    End Function

End Class

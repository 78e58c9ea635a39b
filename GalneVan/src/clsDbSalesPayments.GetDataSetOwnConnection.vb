' Reads rows of the SalesPayments table (sale ID, payment ID and payment amount) into the typed
' clsDsSalesPayments DataSet, a clsDtSalesPayments table or a single clsDrSalesPayments row. The
' GetDataSet and GetRecord functions open and close their own connection from
' g_strConnectionString, while the GetDataRow and GetDataTable functions run on a connection the
' caller supplies. Filters come either from two Int64 key values or from SqlParameter arrays whose
' names, without the '@', become column names joined with AND; the Like variants compare String
' values with LIKE and all other values with '='. The Sort variants check the caller's ORDER BY
' text against g_strOrderByListPattern before splicing it into the SQL. Each function runs inside
' a modPerformance.TraceObject, logs any failure to it, and rethrows it wrapped in an
' ApplicationException, except thread aborts, which pass through unwrapped.
Partial Public NotInheritable Class clsDbSalesPayments

#Region " Data Retrieval procedures - return DataSet "

    Friend Shared Function GetDataSetSort(strOrderBy As String, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSalesPayments
        Using objTracer As New modPerformance.TraceObject()
            Try
                ' The sort text goes into the SQL verbatim, so it must first match
                ' g_strOrderByListPattern. Nothing skips this check and gets the (SELECT NULL)
                ' default below, while an empty string is still tested against the pattern. The
                ' outer Catch catches the exception thrown here and rewraps it, so callers see it
                ' with the method prefix added.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)

                'Obtain records from database generating an ordered DataSet
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] " & _
                    "FROM [SalesPayments]"

                ' Holds one "[column] = @name" clause per parameter, in the same order as the
                ' arguments.
                Dim lstWhere As New List(Of String)
                For Each spParam As SqlClient.SqlParameter In aspParams
                    ' The name is used both as the placeholder in the SQL and, trimmed, as the
                    ' column. A name without '@' would leave no valid placeholder, so it is
                    ' rejected before any SQL runs.
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Trim strips '@' from both ends of the name, which gives the bare column. For
                    ' @fldSaleID and @fldPaymentID the WHERE becomes "[fldSaleID] = @fldSaleID AND
                    ' [fldPaymentID] = @fldPaymentID".
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                ' With no parameters no WHERE is added, so all rows come back rather than none.
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                ' The ORDER BY clause is always appended. When no sort is given, (SELECT NULL)
                ' fills it with a constant that imposes no order, so row order is left to the
                ' server.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' The connection is built from the global string and released by Using even on
                ' error. The explicit Close below only ends it before disposal would.
                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        ' The timeout is in seconds. A query that runs longer fails, and the
                        ' generic Catch wraps that failure like any other.
                        scCommand.CommandTimeout = 60
                        ' The parameter objects attached here are the same ones that produced the
                        ' WHERE clause, so the placeholder names in the text and in the collection
                        ' always agree.
                        scCommand.Parameters.AddRange(aspParams)

                        Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            GetDataSetSort = New clsDsSalesPayments()
                            ' Fill loads into the dataset's table named "SalesPayments", and the
                            ' three selected columns are matched to it by name.
                            daAdapter.Fill(GetDataSetSort, "SalesPayments")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch exABT As Threading.ThreadAbortException
                ' A thread abort is logged and rethrown unchanged rather than wrapped, so callers
                ' still see it as an abort.
                objTracer.Exception(exABT)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                ' Any other failure, including the sort and parameter-name checks thrown above, is
                ' logged and rewrapped, with the original kept as the inner exception.
                Throw New ApplicationException("clsDbSalesPayments.GetDataSet: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Parameter filtering without a sort: String values are matched with LIKE and all other values
    ''' with '='. No ORDER BY is appended, so result order is unspecified. The connection is opened
    ''' and disposed here.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSalesPayments
        Using objTracer As New modPerformance.TraceObject()
            Try
                'Obtain records from database generating a DataSet
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] " & _
                    "FROM [SalesPayments]"

                Dim lstWhere As New List(Of String)
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The branch depends on the runtime type of Value, not on the parameter's
                    ' SqlDbType. No % is added here, so a caller who wants partial matches must
                    ' put the wildcard in the value, e.g. "12%". A String value without wildcards
                    ' then compares like equality.
                    If TypeOf spParam.Value Is String Then
                        'String (non-numeric) parameter types are handled with a LIKE statement with wildcarding
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        'Non-string (numeric) parameter types are handled with a = statement
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)

                        Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            GetDataSetLike = New clsDsSalesPayments()
                            daAdapter.Fill(GetDataSetLike, "SalesPayments")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch exABT As Threading.ThreadAbortException
                objTracer.Exception(exABT)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataSet: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Combines the LIKE/equality filtering of GetDataSetLike with the validated ORDER BY of
    ''' GetDataSetSort, on a connection it owns.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSalesPayments
        Using objTracer As New modPerformance.TraceObject()
            Try
                ' Checked before any SQL is built, under the same rules as GetDataSetSort: Nothing
                ' is allowed, and any other text must match the pattern.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)

                'Obtain records from database generating a DataSet
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] " & _
                    "FROM [SalesPayments]"

                Dim lstWhere As New List(Of String)
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' For example, @fldPaymentAmount with the String value "1%" yields
                    ' "[fldPaymentAmount] LIKE @fldPaymentAmount", while the same name with a
                    ' Decimal value yields "[fldPaymentAmount] = @fldPaymentAmount".
                    If TypeOf spParam.Value Is String Then
                        'String (non-numeric) parameter types are handled with a LIKE statement with wildcarding
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        'Non-string (numeric) parameter types are handled with a = statement
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If


                ' ORDER BY has to follow the WHERE clause, so it is appended only after the
                ' filters are joined. With no sort, (SELECT NULL) keeps the clause valid.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)


                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)

                        Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            GetDataSetLikeSort = New clsDsSalesPayments()
                            ' The typed DataSet is created only after the connection and command
                            ' are in place, so a failure before this point returns nothing.
                            daAdapter.Fill(GetDataSetLikeSort, "SalesPayments")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch exABT As Threading.ThreadAbortException
                objTracer.Exception(exABT)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataSet: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Fetches the rows whose two key columns both equal the given values, on a connection it owns.
    ''' No ORDER BY is used, so order is unspecified.
    ''' </summary>
    Friend Shared Function GetDataSet(lngfldSaleID As Int64, lngfldPaymentID As Int64) As clsDsSalesPayments
        Using objTracer As New modPerformance.TraceObject()
            Try
                'Obtain records from database generating a DataSet
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] " & _
                    "FROM [SalesPayments] " & _
                    "WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID"

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers BigInt from the Int64 arguments. These names must
                        ' match the @fldSaleID and @fldPaymentID placeholders in the SQL text.
                        scCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                        scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

                        Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            GetDataSet = New clsDsSalesPayments()
                            daAdapter.Fill(GetDataSet, "SalesPayments")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch exABT As Threading.ThreadAbortException
                objTracer.Exception(exABT)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataSet: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' A key lookup with a validated sort. Because the WHERE clause is fixed, the ORDER BY is built
    ''' into the same string in one step.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, lngfldSaleID As Int64, lngfldPaymentID As Int64) As clsDsSalesPayments
        Using objTracer As New modPerformance.TraceObject()
            Try
                ' Nothing skips the pattern check and leads to ORDER BY (SELECT NULL). Other text
                ' must match g_strOrderByListPattern.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)

                'Obtain records from database generating an ordered DataSet
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] " & _
                    "FROM [SalesPayments] " & _
                    "WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                        scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

                        Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            GetDataSetSort = New clsDsSalesPayments()
                            daAdapter.Fill(GetDataSetSort, "SalesPayments")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch exABT As Threading.ThreadAbortException
                objTracer.Exception(exABT)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataSet: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs the same query with the same two keys as GetDataSet and returns the same typed DataSet.
    ''' Only the prefix of the wrapped error message differs.
    ''' </summary>
    Friend Shared Function GetRecord(lngfldSaleID As Int64, lngfldPaymentID As Int64) As clsDsSalesPayments
        Using objTracer As New modPerformance.TraceObject()
            Try
                'Obtain records from database generating a DataSet
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] " & _
                                        "FROM [SalesPayments] " & _
                                        "WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID"

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                        scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

                        Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            GetRecord = New clsDsSalesPayments()
                            daAdapter.Fill(GetRecord, "SalesPayments")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch exABT As Threading.ThreadAbortException
                objTracer.Exception(exABT)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetRecord: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Parameter form of GetRecord with equality on every parameter and no ORDER BY clause at all.
    ''' The name-to-column rule and the '@' check match GetDataSetSort.
    ''' </summary>
    Friend Shared Function GetRecord(ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSalesPayments
        Using objTracer As New modPerformance.TraceObject()
            Try
                'Obtain records from database generating a DataSet
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] " & _
                                        "FROM [SalesPayments]"

                Dim lstWhere As New List(Of String)
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The column comes from the name with '@' trimmed, e.g. @fldPaymentID gives
                    ' "[fldPaymentID] = @fldPaymentID".
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)

                        Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            GetRecord = New clsDsSalesPayments()
                            daAdapter.Fill(GetRecord, "SalesPayments")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch exABT As Threading.ThreadAbortException
                objTracer.Exception(exABT)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetRecord: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' LIKE form of GetRecord, building the same SQL as GetDataSetLike on its own connection.
    ''' </summary>
    Friend Shared Function GetRecordLike(ParamArray aspParams() As SqlClient.SqlParameter) As clsDsSalesPayments
        Using objTracer As New modPerformance.TraceObject()
            Try
                'Obtain records from database generating a DataSet
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] " & _
                                        "FROM [SalesPayments]"

                Dim lstWhere As New List(Of String)
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' String values get LIKE and every other value type gets '='. The caller
                    ' supplies any wildcards.
                    If TypeOf spParam.Value Is String Then
                        'String (non-numeric) parameter types are handled with a LIKE statement with wildcarding
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        'Non-string (numeric) parameter types are handled with a = statement
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)

                        Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            GetRecordLike = New clsDsSalesPayments()
                            daAdapter.Fill(GetRecordLike, "SalesPayments")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch exABT As Threading.ThreadAbortException
                objTracer.Exception(exABT)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetRecord: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Reads the entire table on the caller's connection and returns only its first row, or Nothing
    ''' when the table is empty. With no WHERE or ORDER BY, which row comes first is up to the
    ''' server.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlClient.SqlConnection) As clsDbSalesPayments.clsDrSalesPayments
        Using objTracer As New modPerformance.TraceObject()
            ' Preset so that an empty result, which skips the assignment below, returns Nothing.
            GetDataRow = Nothing

            Try
                'Obtain records from database generating a DataTable, return the first Data Row
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] " & _
                                        "FROM [SalesPayments]"

                ' The caller's connection is neither opened nor closed here. Fill opens a closed
                ' connection and closes it again afterwards, and leaves an already open one open.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Rows are loaded into the typed table so that the first one can be cast
                        ' to clsDrSalesPayments. The cast relies on that table creating rows of
                        ' this type.
                        Using dt As New clsDbSalesPayments.clsDtSalesPayments()
                            daAdapter.Fill(dt)
                            If dt.Rows.Count > 0 Then
                                ' The row is returned out of the Using block and still refers to
                                ' the table it was loaded into.
                                GetDataRow = CType(dt.Rows(0), clsDbSalesPayments.clsDrSalesPayments)
                            End If
                        End Using
                    End Using
                End Using
            Catch exABT As Threading.ThreadAbortException
                objTracer.Exception(exABT)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataRow: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the first row that equals every parameter, on the caller's connection. With no
    ''' parameters it reads the whole table, like the single-argument overload.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter) As clsDbSalesPayments.clsDrSalesPayments
        Using objTracer As New modPerformance.TraceObject()
            GetDataRow = Nothing

            Try
                'Obtain records from database generating a DataTable, return the first Data Row
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] " & _
                                        "FROM [SalesPayments]"

                Dim lstWhere As New List(Of String)
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The same name-to-column rule as the DataSet functions: '@' is trimmed from
                    ' the name to give the column.
                    lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The caller's parameter objects are attached to this command unchanged, so
                    ' their names must match the placeholders built above.
                    scCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Using dt As New clsDbSalesPayments.clsDtSalesPayments()
                            daAdapter.Fill(dt)
                            If dt.Rows.Count > 0 Then
                                GetDataRow = CType(dt.Rows(0), clsDbSalesPayments.clsDrSalesPayments)
                            End If
                        End Using
                    End Using
                End Using
            Catch exABT As Threading.ThreadAbortException
                objTracer.Exception(exABT)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataRow: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' LIKE/equality form of GetDataRow. A wildcard pattern may match many rows, but only the first
    ''' row the server returns is kept.
    ''' </summary>
    Friend Shared Function GetDataRowLike(scConnection As SqlClient.SqlConnection, ParamArray aspParams() As SqlClient.SqlParameter) As clsDbSalesPayments.clsDrSalesPayments
        Using objTracer As New modPerformance.TraceObject()
            GetDataRowLike = Nothing

            Try
                'Obtain records from database generating a DataTable, return the first Data Row
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] " & _
                                        "FROM [SalesPayments]"

                Dim lstWhere As New List(Of String)
                For Each spParam As SqlClient.SqlParameter In aspParams
                    If spParam.ParameterName.StartsWith("@") = False Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' String values are compared with LIKE and any other value with '='. The
                    ' caller supplies any wildcards.
                    If TypeOf spParam.Value Is String Then
                        'String (non-numeric) parameter types are handled with a LIKE statement with wildcarding
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        'Non-string (numeric) parameter types are handled with a = statement
                        lstWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next

                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray(), " AND ")
                End If

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)

                    Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Using dt As New clsDbSalesPayments.clsDtSalesPayments()
                            daAdapter.Fill(dt)
                            ' Nothing stays the result when no row matches.
                            If dt.Rows.Count > 0 Then
                                GetDataRowLike = CType(dt.Rows(0), clsDbSalesPayments.clsDrSalesPayments)
                            End If
                        End Using
                    End Using
                End Using
            Catch exABT As Threading.ThreadAbortException
                objTracer.Exception(exABT)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataRow: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the first row for the given key pair on the caller's connection, or Nothing if there
    ''' is none.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlClient.SqlConnection, lngfldSaleID As Int64, lngfldPaymentID As Int64) As clsDbSalesPayments.clsDrSalesPayments
        Using objTracer As New modPerformance.TraceObject()
            GetDataRow = Nothing

            Try
                'Obtain records from database generating a DataTable, return the first Data Row
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] " & _
                                        "FROM [SalesPayments] " & _
                                        "WHERE [fldSaleID] = @fldSaleID AND [fldPaymentID] = @fldPaymentID"

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' BigInt parameters are inferred from the Int64 arguments, and their names
                    ' match the placeholders in the fixed WHERE clause.
                    scCommand.Parameters.AddWithValue("@fldSaleID", lngfldSaleID)
                    scCommand.Parameters.AddWithValue("@fldPaymentID", lngfldPaymentID)

                    Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        Using dt As New clsDbSalesPayments.clsDtSalesPayments()
                            daAdapter.Fill(dt)
                            If dt.Rows.Count > 0 Then
                                GetDataRow = CType(dt.Rows(0), clsDbSalesPayments.clsDrSalesPayments)
                            End If
                        End Using
                    End Using
                End Using
            Catch exABT As Threading.ThreadAbortException
                objTracer.Exception(exABT)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataRow: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads the whole SalesPayments table into a new typed table on the caller's connection.
    ''' Nothing filters the rows, so the table's full contents are read into memory.
    ''' </summary>
    Friend Shared Function GetDataTable(scConnection As SqlClient.SqlConnection) As clsDbSalesPayments.clsDtSalesPayments
        Using objTracer As New modPerformance.TraceObject()
            Try
                'Obtain records from database generating a DataTable
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] " & _
                                        "FROM [SalesPayments]"

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        GetDataTable = New clsDbSalesPayments.clsDtSalesPayments()
                        ' Fill without a table name loads straight into this typed DataTable,
                        ' which becomes the return value.
                        daAdapter.Fill(GetDataTable)
                    End Using
                End Using
            Catch exABT As Threading.ThreadAbortException
                objTracer.Exception(exABT)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                Throw New ApplicationException("clsDbSalesPayments.GetDataTable: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Sorted form of GetDataTable. strOrderBy comes before the connection, as in the other Sort
    ''' functions.
    ''' </summary>
    Friend Shared Function GetDataTableSort(strOrderBy As String, scConnection As SqlClient.SqlConnection) As clsDbSalesPayments.clsDtSalesPayments
        Using objTracer As New modPerformance.TraceObject()
            Try
                ' The sort text is checked against g_strOrderByListPattern before it is spliced
                ' in. Nothing skips the check and gives ORDER BY (SELECT NULL).
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)

                'Obtain records from database generating a sorted DataTable
                Dim strSQL As String = "SELECT [fldSaleID], [fldPaymentID], [fldPaymentAmount] " & _
                                        "FROM [SalesPayments] " & _
                                        "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60

                    Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        GetDataTableSort = New clsDbSalesPayments.clsDtSalesPayments()
                        daAdapter.Fill(GetDataTableSort)
                    End Using
                End Using
            Catch exABT As Threading.ThreadAbortException
                objTracer.Exception(exABT)
                Throw
            Catch ex As Exception
                objTracer.Exception(ex)
                ' The validation failure above also ends up here, wrapped with the original as its
                ' inner exception.
                Throw New ApplicationException("clsDbSalesPayments.GetDataTable: Error retrieving data from table ""SalesPayments"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

End Class

' Reads rows of the DiscountType table and returns them either as a new typed dataset or as the
' first typed row. Each method builds a SELECT of the same five columns. It may add a WHERE clause
' built from caller-supplied SqlParameter objects, where each parameter name maps to a column and
' String values use LIKE in the Like variants. It may also add an ORDER BY that SafeOrderBy has
' checked, then fills through SqlDataAdapter. Dataset methods open their own connection from
' modGlobals.g_strConnectionString, while row methods use a connection the caller passes in.
' Failures go to the trace object and are rethrown wrapped, except thread aborts.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbDiscountType

    ''' <summary>
    ''' Returns the text to append after " ORDER BY ". That text is either the caller's string
    ''' unchanged, once it passes the pattern check, or a neutral expression when none is given.
    ''' Callers append the result directly, so this check is the only gate on that part of the
    ''' statement.
    ''' </summary>
    Private Shared Function SafeOrderBy(strOrderBy As String) As String
        If String.IsNullOrEmpty(strOrderBy) Then
            ' SQL Server accepts the constant expression "(SELECT NULL)" after ORDER BY, and it
            ' leaves the row order unspecified. Nothing or "" therefore yields a valid statement
            ' with no sorting instead of a dangling "ORDER BY".
            Return "(SELECT NULL)"
        End If
        ' The pattern admits only a comma-separated list of column names, each plain or in square
        ' brackets, optionally dotted, and each optionally followed by ASC or DESC.
        ' A list like "[fldDiscountTypeDescription] DESC, [fldDiscountTypeID]" passes,
        ' while anything containing a quote, semicolon, dash, parenthesis or extra words throws
        ' before any SQL is built. Widening the pattern widens what reaches the statement text.
        If Not Regex.IsMatch(strOrderBy, "^\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?:ASC|DESC))?\s*(?:,\s*(?:\[[\w\s]+\]|\w+)(?:\.(?:\[[\w\s]+\]|\w+))*(?:\s+(?:ASC|DESC))?\s*)*$", RegexOptions.IgnoreCase) Then
            ' Raised inside the callers' Try blocks, so it reaches their callers wrapped in the
            ' outer ApplicationException, whose message includes this text.
            Throw New ApplicationException("Invalid ORDER BY clause: " & strOrderBy)
        End If
        ' Returned exactly as given, spacing and casing included, since the pattern had to match
        ' the whole string from start to end.
        Return strOrderBy
    End Function

    ''' <summary>
    ''' Returns every DiscountType row that matches all given parameters, with each parameter acting
    ''' as a column filter. With no parameters the statement has no WHERE and all rows come back in
    ''' the dataset's "DiscountType" table.
    ''' </summary>
    Friend Shared Function GetDataSet(ParamArray aspParams() As SqlParameter) As clsDsDiscountType

        ' objTrace spans the whole call and receives every caught exception before it is rethrown.
        ' Its Using also ends on the success path, after the return value is set.
        Using objTrace As New modPerformance.TraceObject
            Dim dsDiscountType As clsDsDiscountType

            Try
                Dim strSQL As String
                Dim lstWhere As List(Of String)
                Dim spParam As SqlParameter

                lstWhere = New List(Of String)

                ' The column list is fixed and every method here selects the same five columns, so
                ' the typed dataset and typed table always receive the same shape.
                strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"

                ' A call with no arguments gives an empty array and the loop is skipped. Passing
                ' Nothing explicitly makes For Each throw, and that error is wrapped by the Catch
                ' below.
                For Each spParam In aspParams
                    ' The leading "@" is needed because the same name is used twice: stripped, it
                    ' forms the column identifier, and kept, it is the placeholder. A name without
                    ' it is rejected before any connection opens.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    ' A parameter "@fldDiscountTypeActive" adds "[fldDiscountTypeActive] =
                    ' @fldDiscountTypeActive". Trim removes "@" from both ends, so each parameter
                    ' name must equal a DiscountType column, or SQL Server rejects the statement
                    ' when it runs.
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters the list stays empty and the WHERE keyword is left out, since
                ' "WHERE" with nothing after it is invalid SQL.
                If lstWhere.Count > 0 Then
                    ' Two parameters "@fldDiscountTypeActive" and "@DiscountTypeManagerOnly" give
                    ' "WHERE [fldDiscountTypeActive] = @fldDiscountTypeActive AND
                    ' [DiscountTypeManagerOnly] = @DiscountTypeManagerOnly". Filters only narrow
                    ' the result; no OR can be expressed.
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                ' The connection is created and opened here and lives only for this call. Between
                ' calls nothing is shared except the global connection string.
                Using cnConn As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)

                    cnConn.Open()

                    Using cmCmd As New SqlClient.SqlCommand(strSQL, cnConn)
                        ' Sixty seconds instead of SqlClient's default; if the command runs
                        ' longer, it fails and the exception enters the Catch below.
                        cmCmd.CommandTimeout = 60
                        ' The caller's own SqlParameter objects are attached, so their values,
                        ' types and sizes are what the server receives. The WHERE text only refers
                        ' to them by name.
                        cmCmd.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlClient.SqlDataAdapter(cmCmd)
                            dsDiscountType = New clsDsDiscountType
                            ' Fill adds rows to the dataset's table named "DiscountType" and does
                            ' not clear it first. The dataset is created just above, so it starts
                            ' empty.
                            daAdapter.Fill(dsDiscountType, "DiscountType")
                        End Using
                    End Using

                    ' Closed explicitly before the Using disposes the connection; disposal would
                    ' also close it.
                    cnConn.Close()

                End Using


            Catch myEx As Threading.ThreadAbortException
                ' A ThreadAbortException is rethrown with a bare Throw, so the original exception
                ' and stack trace propagate unwrapped. Only other exceptions are converted below.
                objTrace.Exception(myEx)
                Throw
            Catch myEx As Exception
                objTrace.Exception(myEx)
                ' Every other failure, including the '@' check above and any SQL error, becomes an
                ' ApplicationException with the original as InnerException. Callers looking for a
                ' SqlException must unwrap it.
                Throw New ApplicationException("clsDbDiscountType.GetDataSet: Error retrieving data from table ""DiscountType"": " & myEx.Message, myEx)
            End Try

            ' Reached only when the Try completes, since both Catch blocks end by throwing, so
            ' dsDiscountType is always assigned here.
            Return dsDiscountType
        End Using

    End Function

    ''' <summary>
    ''' Filters the same way as the ParamArray GetDataSet and adds an ORDER BY from SafeOrderBy. For
    ''' "[fldDiscountTypeDescription] DESC" the statement ends "ORDER BY
    ''' [fldDiscountTypeDescription] DESC", and for an empty string it ends "ORDER BY (SELECT
    ''' NULL)".
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsDiscountType

        Using objTrace As New modPerformance.TraceObject
            Dim dsDiscountType As clsDsDiscountType

            Try
                Dim strSQL As String
                Dim lstWhere As List(Of String)
                Dim spParam As SqlParameter

                lstWhere = New List(Of String)

                strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                ' ORDER BY must follow WHERE, so it is appended after the filters are joined.
                ' SafeOrderBy runs here, before the connection opens, so a rejected sort never
                ' reaches the server.
                strSQL &= " ORDER BY " & SafeOrderBy(strOrderBy)

                Using cnConn As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)

                    cnConn.Open()

                    Using cmCmd As New SqlClient.SqlCommand(strSQL, cnConn)
                        cmCmd.CommandTimeout = 60
                        cmCmd.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlClient.SqlDataAdapter(cmCmd)
                            dsDiscountType = New clsDsDiscountType
                            daAdapter.Fill(dsDiscountType, "DiscountType")
                        End Using
                    End Using

                    cnConn.Close()

                End Using


            Catch myEx As Threading.ThreadAbortException
                objTrace.Exception(myEx)
                Throw
            Catch myEx As Exception
                objTrace.Exception(myEx)
                Throw New ApplicationException("clsDbDiscountType.GetDataSet: Error retrieving data from table ""DiscountType"": " & myEx.Message, myEx)
            End Try

            Return dsDiscountType
        End Using

    End Function
    Friend Shared Function GetDataSetLike(ParamArray aspParams() As SqlParameter) As clsDsDiscountType

        Using objTrace As New modPerformance.TraceObject
            Dim dsDiscountType As clsDsDiscountType

            Try
                Dim strSQL As String
                Dim lstWhere As List(Of String)
                Dim spParam As SqlParameter

                lstWhere = New List(Of String)

                strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ElseIf TypeOf spParam.Value Is String Then
                        ' The parameter "@fldDiscountTypeDescription" with Value "%Staff%" adds
                        ' "[fldDiscountTypeDescription] LIKE @fldDiscountTypeDescription".
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using cnConn As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)

                    cnConn.Open()

                    Using cmCmd As New SqlClient.SqlCommand(strSQL, cnConn)
                        cmCmd.CommandTimeout = 60
                        cmCmd.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlClient.SqlDataAdapter(cmCmd)
                            dsDiscountType = New clsDsDiscountType
                            daAdapter.Fill(dsDiscountType, "DiscountType")
                        End Using
                    End Using

                    cnConn.Close()

                End Using


            Catch myEx As Threading.ThreadAbortException
                objTrace.Exception(myEx)
                Throw
            Catch myEx As Exception
                objTrace.Exception(myEx)
                Throw New ApplicationException("clsDbDiscountType.GetDataSet: Error retrieving data from table ""DiscountType"": " & myEx.Message, myEx)
            End Try

            Return dsDiscountType
        End Using

    End Function

    ''' <summary>
    ''' Combines the LIKE rule of GetDataSetLike with the ORDER BY of GetDataSetSort, and assembles
    ''' the statement in the order SELECT, WHERE, ORDER BY.
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(strOrderBy As String, ParamArray aspParams() As SqlParameter) As clsDsDiscountType

        Using objTrace As New modPerformance.TraceObject
            Dim dsDiscountType As clsDsDiscountType

            Try
                Dim strSQL As String
                Dim lstWhere As List(Of String)
                Dim spParam As SqlParameter

                lstWhere = New List(Of String)

                strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ElseIf TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If
                ' Appended whether or not any filter was added, so with no parameters the
                ' statement is the full table followed by the ORDER BY.
                strSQL &= " ORDER BY " & SafeOrderBy(strOrderBy)

                Using cnConn As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)

                    cnConn.Open()

                    Using cmCmd As New SqlClient.SqlCommand(strSQL, cnConn)
                        cmCmd.CommandTimeout = 60
                        cmCmd.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlClient.SqlDataAdapter(cmCmd)
                            dsDiscountType = New clsDsDiscountType
                            daAdapter.Fill(dsDiscountType, "DiscountType")
                        End Using
                    End Using

                    cnConn.Close()

                End Using


            Catch myEx As Threading.ThreadAbortException
                objTrace.Exception(myEx)
                Throw
            Catch myEx As Exception
                objTrace.Exception(myEx)
                Throw New ApplicationException("clsDbDiscountType.GetDataSet: Error retrieving data from table ""DiscountType"": " & myEx.Message, myEx)
            End Try

            Return dsDiscountType
        End Using

    End Function
    ''' <summary>
    ''' Returns the rows whose fldDiscountTypeID equals the given value in a new dataset. The WHERE
    ''' text is fixed and only the value varies. No match gives an empty "DiscountType" table, not
    ''' Nothing.
    ''' </summary>
    Friend Shared Function GetDataSet(lngfldDiscountTypeID As Long) As clsDsDiscountType


        Using objTrace As New modPerformance.TraceObject
            Dim dsDiscountType As clsDsDiscountType


            Try
                Dim strSQL As String

                strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType] WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

                Using cnConn As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)

                    cnConn.Open()

                    Using cmCmd As New SqlClient.SqlCommand(strSQL, cnConn)
                        cmCmd.CommandTimeout = 60
                        ' AddWithValue infers the parameter type from the Long, so the value is
                        ' sent as bigint.
                        cmCmd.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)
                        Using daAdapter As New SqlClient.SqlDataAdapter(cmCmd)
                            dsDiscountType = New clsDsDiscountType
                            daAdapter.Fill(dsDiscountType, "DiscountType")
                        End Using
                    End Using

                    cnConn.Close()

                End Using


            Catch myEx As Threading.ThreadAbortException
                objTrace.Exception(myEx)
                Throw
            Catch myEx As Exception
                objTrace.Exception(myEx)
                Throw New ApplicationException("clsDbDiscountType.GetDataSet: Error retrieving data from table ""DiscountType"": " & myEx.Message, myEx)
            End Try

            Return dsDiscountType
        End Using

    End Function

    ''' <summary>
    ''' Uses the same fixed ID filter plus a checked ORDER BY, which only changes the result when
    ''' more than one row shares the given ID.
    ''' </summary>
    Friend Shared Function GetDataSetSort(strOrderBy As String, lngfldDiscountTypeID As Long) As clsDsDiscountType


        Using objTrace As New modPerformance.TraceObject
            Dim dsDiscountType As clsDsDiscountType


            Try
                Dim strSQL As String

                ' The sort text is checked while the string is built inside the Try, so a rejected
                ' clause surfaces wrapped like any other failure.
                strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType] WHERE [fldDiscountTypeID] = @fldDiscountTypeID ORDER BY " & SafeOrderBy(strOrderBy)

                Using cnConn As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)

                    cnConn.Open()

                    Using cmCmd As New SqlClient.SqlCommand(strSQL, cnConn)
                        cmCmd.CommandTimeout = 60
                        cmCmd.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)
                        Using daAdapter As New SqlClient.SqlDataAdapter(cmCmd)
                            dsDiscountType = New clsDsDiscountType
                            daAdapter.Fill(dsDiscountType, "DiscountType")
                        End Using
                    End Using

                    cnConn.Close()

                End Using


            Catch myEx As Threading.ThreadAbortException
                objTrace.Exception(myEx)
                Throw
            Catch myEx As Exception
                objTrace.Exception(myEx)
                Throw New ApplicationException("clsDbDiscountType.GetDataSet: Error retrieving data from table ""DiscountType"": " & myEx.Message, myEx)
            End Try

            Return dsDiscountType
        End Using

    End Function

    ''' <summary>
    ''' Runs the same statement as GetDataSet(Long) and likewise returns a whole dataset rather than
    ''' one row; only the prefix of its error message differs. Callers wanting a single record read
    ''' the first row of the "DiscountType" table and must handle it being empty.
    ''' </summary>
    Friend Shared Function GetRecord(lngfldDiscountTypeID As Long) As clsDsDiscountType

        Using objTrace As New modPerformance.TraceObject
            Dim dsDiscountType As clsDsDiscountType

            Try
                Dim strSQL As String

                strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType] WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

                Using cnConn As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)

                    cnConn.Open()

                    Using cmCmd As New SqlClient.SqlCommand(strSQL, cnConn)
                        cmCmd.CommandTimeout = 60
                        cmCmd.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)
                        Using daAdapter As New SqlClient.SqlDataAdapter(cmCmd)
                            dsDiscountType = New clsDsDiscountType
                            daAdapter.Fill(dsDiscountType, "DiscountType")
                        End Using
                    End Using

                    cnConn.Close()

                End Using

            Catch myEx As Threading.ThreadAbortException
                objTrace.Exception(myEx)
                Throw
            Catch myEx As Exception
                objTrace.Exception(myEx)
                Throw New ApplicationException("clsDbDiscountType.GetRecord: Error retrieving data from table ""DiscountType"": " & myEx.Message, myEx)
            End Try

            Return dsDiscountType
        End Using

    End Function

    ''' <summary>
    ''' Builds its filter the same way as the ParamArray GetDataSet, comparing every parameter with
    ''' "=". Despite the name, the dataset may hold any number of rows, including none.
    ''' </summary>
    Friend Shared Function GetRecord(ParamArray aspParams() As SqlParameter) As clsDsDiscountType


        Using objTrace As New modPerformance.TraceObject
            Dim dsDiscountType As clsDsDiscountType


            Try
                Dim strSQL As String
                Dim lstWhere As List(Of String)
                Dim spParam As SqlParameter

                lstWhere = New List(Of String)

                strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using cnConn As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)

                    cnConn.Open()

                    Using cmCmd As New SqlClient.SqlCommand(strSQL, cnConn)
                        cmCmd.CommandTimeout = 60
                        cmCmd.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlClient.SqlDataAdapter(cmCmd)
                            dsDiscountType = New clsDsDiscountType
                            daAdapter.Fill(dsDiscountType, "DiscountType")
                        End Using
                    End Using

                    cnConn.Close()

                End Using


            Catch myEx As Threading.ThreadAbortException
                objTrace.Exception(myEx)
                Throw
            Catch myEx As Exception
                objTrace.Exception(myEx)
                Throw New ApplicationException("clsDbDiscountType.GetRecord: Error retrieving data from table ""DiscountType"": " & myEx.Message, myEx)
            End Try

            Return dsDiscountType
        End Using

    End Function
    ''' <summary>
    ''' LIKE variant of GetRecord and equivalent in SQL to GetDataSetLike. A "%" or "_" inside a
    ''' String value acts as a wildcard, not a literal character.
    ''' </summary>
    Friend Shared Function GetRecordLike(ParamArray aspParams() As SqlParameter) As clsDsDiscountType

        Using objTrace As New modPerformance.TraceObject
            Dim dsDiscountType As clsDsDiscountType


            Try
                Dim strSQL As String
                Dim lstWhere As List(Of String)
                Dim spParam As SqlParameter

                lstWhere = New List(Of String)

                strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ElseIf TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using cnConn As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)

                    cnConn.Open()

                    Using cmCmd As New SqlClient.SqlCommand(strSQL, cnConn)
                        cmCmd.CommandTimeout = 60
                        cmCmd.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlClient.SqlDataAdapter(cmCmd)
                            dsDiscountType = New clsDsDiscountType
                            daAdapter.Fill(dsDiscountType, "DiscountType")
                        End Using
                    End Using

                    cnConn.Close()

                End Using


            Catch myEx As Threading.ThreadAbortException
                objTrace.Exception(myEx)
                Throw
            Catch myEx As Exception
                objTrace.Exception(myEx)
                Throw New ApplicationException("clsDbDiscountType.GetRecord: Error retrieving data from table ""DiscountType"": " & myEx.Message, myEx)
            End Try

            Return dsDiscountType
        End Using

    End Function


    ''' <summary>
    ''' Returns the first row of the whole DiscountType table, or Nothing when the table is empty.
    ''' The statement has no ORDER BY, so the server decides which row comes first.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlConnection) As clsDrDiscountType

        Using objTrace As New modPerformance.TraceObject
            Dim drDataRow As clsDrDiscountType = Nothing


            Try
                Dim strSQL As String

                strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"

                ' Runs on the caller's connection and neither opens nor closes it.
                ' SqlDataAdapter.Fill opens a closed connection for the fill and closes it
                ' afterwards, so either state works. No Transaction is set on the command, so
                ' SqlClient rejects it if the connection has a pending local transaction.
                Using cmCmd As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmCmd.CommandTimeout = 60

                    Using daAdapter As New SqlClient.SqlDataAdapter(cmCmd)

                        ' The typed table receives every row the query returns, but only Rows(0)
                        ' is kept.
                        Using dtDiscountType As New clsDtDiscountType
                            daAdapter.Fill(dtDiscountType)
                            If dtDiscountType.Rows.Count > 0 Then
                                ' DirectCast relies on the typed table creating its rows as
                                ' clsDrDiscountType. Otherwise it raises InvalidCastException,
                                ' which the Catch below wraps.
                                drDataRow = DirectCast(dtDiscountType.Rows(0), clsDrDiscountType)
                            End If
                        End Using
                    End Using

                End Using

            Catch myEx As Threading.ThreadAbortException
                objTrace.Exception(myEx)
                Throw
            Catch myEx As Exception
                objTrace.Exception(myEx)
                Throw New ApplicationException("clsDbDiscountType.GetDataRow: Error retrieving data from table ""DiscountType"": " & myEx.Message, myEx)
            End Try

            ' Nothing when no row was read, so callers must test the result before use.
            Return drDataRow
        End Using

    End Function

    ''' <summary>
    ''' Filters like the ParamArray GetDataSet but runs on the caller's connection and returns only
    ''' the first matching row, or Nothing. With no parameters it behaves like
    ''' GetDataRow(scConnection).
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDrDiscountType

        Using objTrace As New modPerformance.TraceObject
            Dim drDataRow As clsDrDiscountType = Nothing


            Try
                Dim strSQL As String
                Dim lstWhere As List(Of String)
                Dim spParam As SqlParameter

                lstWhere = New List(Of String)

                strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using cmCmd As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmCmd.CommandTimeout = 60
                    ' Attached after the WHERE text is built; each placeholder in the text is the
                    ' same string as a name in this collection, which keeps it bound.
                    cmCmd.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmCmd)
                        Using dtDiscountType As New clsDtDiscountType
                            daAdapter.Fill(dtDiscountType)
                            If dtDiscountType.Rows.Count > 0 Then
                                drDataRow = DirectCast(dtDiscountType.Rows(0), clsDrDiscountType)
                            End If
                        End Using
                    End Using

                End Using


            Catch myEx As Threading.ThreadAbortException
                objTrace.Exception(myEx)
                Throw
            Catch myEx As Exception
                objTrace.Exception(myEx)
                Throw New ApplicationException("clsDbDiscountType.GetDataRow: Error retrieving data from table ""DiscountType"": " & myEx.Message, myEx)
            End Try

            Return drDataRow
        End Using

    End Function

    ''' <summary>
    ''' Row-returning form of GetDataSetLike: String values compare with LIKE, others with "=", and
    ''' the first match or Nothing comes back. A pattern can match several rows, and with no ORDER
    ''' BY the query does not fix which one is returned.
    ''' </summary>
    Friend Shared Function GetDataRowLike(scConnection As SqlConnection, ParamArray aspParams() As SqlParameter) As clsDrDiscountType

        Using objTrace As New modPerformance.TraceObject
            Dim drDataRow As clsDrDiscountType = Nothing


            Try
                Dim strSQL As String
                Dim lstWhere As List(Of String)
                Dim spParam As SqlParameter

                lstWhere = New List(Of String)

                strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType]"

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ElseIf TypeOf spParam.Value Is String Then
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using cmCmd As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmCmd.CommandTimeout = 60
                    cmCmd.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmCmd)
                        Using dtDiscountType As New clsDtDiscountType
                            daAdapter.Fill(dtDiscountType)
                            If dtDiscountType.Rows.Count > 0 Then
                                drDataRow = DirectCast(dtDiscountType.Rows(0), clsDrDiscountType)
                            End If
                        End Using
                    End Using
                End Using
            Catch myEx As Threading.ThreadAbortException
                objTrace.Exception(myEx)
                Throw
            Catch myEx As Exception
                objTrace.Exception(myEx)
                Throw New ApplicationException("clsDbDiscountType.GetDataRow: Error retrieving data from table ""DiscountType"": " & myEx.Message, myEx)
            End Try

            Return drDataRow
        End Using
    End Function


    ''' <summary>
    ''' Returns the row whose fldDiscountTypeID equals the given value, or Nothing when there is
    ''' none. It uses the caller's connection the same way as the other GetDataRow overloads.
    ''' </summary>
    Friend Shared Function GetDataRow(scConnection As SqlConnection, lngfldDiscountTypeID As Long) As clsDrDiscountType

        Using objTrace As New modPerformance.TraceObject
            Dim drDataRow As clsDrDiscountType = Nothing


            Try
                Dim strSQL As String

                strSQL = "SELECT [fldDiscountTypeID], [fldDiscountTypeDescription], [fldDiscountTypeActive], [fldDiscountTypePercentage], [DiscountTypeManagerOnly] FROM [DiscountType] WHERE [fldDiscountTypeID] = @fldDiscountTypeID"

                Using cmCmd As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmCmd.CommandTimeout = 60
                    cmCmd.Parameters.AddWithValue("@fldDiscountTypeID", lngfldDiscountTypeID)
                    Using daAdapter As New SqlClient.SqlDataAdapter(cmCmd)

                        Using dtDiscountType As New clsDtDiscountType
                            daAdapter.Fill(dtDiscountType)
                            ' Rows.Count is zero when no row has this ID, so drDataRow stays
                            ' Nothing.
                            If dtDiscountType.Rows.Count > 0 Then
                                drDataRow = DirectCast(dtDiscountType.Rows(0), clsDrDiscountType)
                            End If
                        End Using
                    End Using

                End Using


            Catch myEx As Threading.ThreadAbortException
                objTrace.Exception(myEx)
                Throw
            Catch myEx As Exception
                objTrace.Exception(myEx)
                Throw New ApplicationException("clsDbDiscountType.GetDataRow: Error retrieving data from table ""DiscountType"": " & myEx.Message, myEx)
            End Try

            Return drDataRow
        End Using

    End Function

End Class

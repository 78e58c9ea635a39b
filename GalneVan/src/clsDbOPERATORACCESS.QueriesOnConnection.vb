' Reads rows of the OPERATORACCESS table over a caller-supplied SqlConnection and returns them as
' a single typed row, a typed data table or a typed data set. Each query method builds a SELECT of
' the same three columns. It then may add a WHERE clause: either a fixed match on fldOperatorCode
' and fldAccessID, or one condition per SqlParameter whose name gives the column. It may also
' append an ORDER BY that strCheckedOrderBy has vetted, and it fills the result through a
' SqlDataAdapter with a five-second command timeout. None of the methods opens or closes the
' connection itself; that is left to Fill. Errors follow one pattern: a ThreadAbortException is
' reported to the TraceObject and rethrown as is, while any other exception is reported and
' rethrown inside an ApplicationException that keeps the original as InnerException.
Partial Public NotInheritable Class clsDbOPERATORACCESS

#Region "Get Methods"

    ''' <summary> Gets a DataRow for the \"OPERATORACCESS\" table. </summary>
    ''' <param name="scConnection">Required: A valid SqlConnection object.</param>
    ''' <param name="lngfldAccessID">Required: The value for the fldAccessID field.</param>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlClient.SqlConnection, ByVal shtfldOperatorCode As Short, ByVal lngfldAccessID As Long) As clsDrOPERATORACCESS
        ' The whole method runs inside the TraceObject's Using block, so its Dispose runs whether
        ' the method returns normally or throws, and both Catch blocks pass it the exception
        ' before rethrowing.
        Using trcPerformance As New TraceObject()
            ' Stays Nothing unless the query returns at least one row, so a caller must test the
            ' result for Nothing; a missing key pair does not raise an exception.
            Dim drDataRow As clsDrOPERATORACCESS = Nothing
            Try
                ' Both key values reach the server as parameters rather than as text, and Fill
                ' maps the three result columns into clsDtOPERATORACCESS by column name.
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OPERATORACCESS] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"
                Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    ' CommandTimeout is measured in seconds; a query running longer fails with a
                    ' SqlException, which the general Catch below wraps like any other error.
                    cmCommand.CommandTimeout = 5
                    ' AddWithValue infers the SQL type from the .NET type of the argument, so the
                    ' Short is sent as smallint and the Long as bigint.
                    cmCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    cmCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    Using adAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        ' The table is disposed when this block ends, so the row is picked out of
                        ' it into drDataRow inside the block.
                        Using dtDataTable As New clsDtOPERATORACCESS
                            ' Fill opens the connection if it is closed and closes it again
                            ' afterwards, while an already open connection is left open, so the
                            ' caller's connection state is the same after the call.
                            adAdapter.Fill(dtDataTable)
                            ' Only the first row is kept and any further matches are dropped; the
                            ' DirectCast needs the typed table to hold clsDrOPERATORACCESS rows.
                            If dtDataTable.Rows.Count > 0 Then drDataRow = DirectCast(dtDataTable.Rows.Item(0), clsDrOPERATORACCESS)
                        End Using
                    End Using
                End Using
            Catch eThreadAbort As Threading.ThreadAbortException
                ' Caught ahead of the general handler so a thread abort is reported and rethrown
                ' unchanged instead of being wrapped; the runtime would re-raise it at the end of
                ' the Catch in any case.
                trcPerformance.Exception(eThreadAbort)
                Throw
            Catch e As Exception
                trcPerformance.Exception(e)
                ' Every other failure, including SQL errors, timeouts and a closed or Nothing
                ' connection, becomes an ApplicationException whose message ends with the original
                ' message and whose InnerException keeps the original exception for callers that
                ' need its type.
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataRow: Error retrieving data from table ""OPERATORACCESS"": " & e.Message, e)
            End Try
            ' Reached only when nothing was thrown; the result is the first matching row or
            ' Nothing.
            Return drDataRow
        End Using  ' trc
    End Function ' GetDataRow

    ''' <summary> Gets an unsorted DataTable for the \"OPERATORACCESS\" table. </summary>
    ''' <param name="scConnection">Required.</param>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection) As clsDtOPERATORACCESS
        Using trcPerformance As New TraceObject()
            Try
                ' With no WHERE and no ORDER BY, every row of the table comes back, in whatever
                ' order the server produces.
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OPERATORACCESS]"
                Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 5
                    Using adAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        ' The table is not in a Using block because it is the return value; the
                        ' caller takes it over and is responsible for disposing it.
                        Dim dtDataTable As New clsDtOPERATORACCESS
                        adAdapter.Fill(dtDataTable)
                        ' Returning from inside the Using blocks still disposes the adapter and
                        ' the command before control reaches the caller.
                        Return dtDataTable
                    End Using
                End Using
            Catch eThreadAbort As Threading.ThreadAbortException
                trcPerformance.Exception(eThreadAbort)
                Throw
            Catch e As Exception
                trcPerformance.Exception(e)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataTable: Error retrieving data from table ""OPERATORACCESS"": " & e.Message, e)
            End Try
        End Using  ' trc
    End Function ' GetDataTable

    ''' <summary> Gets a sorted DataTable for the \"OPERATORACCESS\" table. </summary>
    ''' <param name="scConnection">Required.</param>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection) As clsDtOPERATORACCESS
        Using trcPerformance As New TraceObject()
            Try
                ' The sort text is concatenated into the SQL because column names can't be passed
                ' as parameters. strCheckedOrderBy throws unless every comma-separated item names
                ' a known column with an optional ASC or DESC. That throw happens inside the Try,
                ' so it reaches the caller wrapped in the general handler's ApplicationException.
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OPERATORACCESS] ORDER BY " & strCheckedOrderBy(strOrderBy)
                Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 5
                    Using adAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        Dim dtDataTable As New clsDtOPERATORACCESS
                        adAdapter.Fill(dtDataTable)
                        Return dtDataTable
                    End Using
                End Using
            Catch eThreadAbort As Threading.ThreadAbortException
                trcPerformance.Exception(eThreadAbort)
                Throw
            Catch e As Exception
                trcPerformance.Exception(e)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataTable: Error retrieving data from table ""OPERATORACCESS"": " & e.Message, e)
            End Try
        End Using  ' trc
    End Function ' GetDataTableSort

    ''' <summary> Gets an unsorted DataTable for the \"OPERATORACCESS\" table. </summary>
    ''' <param name="scConnection">Required: A valid SqlConnection object.</param>
    ''' <param name="aspParams">Required. Zero or more instances of SqlParameter.</param>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtOPERATORACCESS
        Using trcPerformance As New TraceObject()
            Try
                Dim strSQL As String
                Dim spParam As SqlClient.SqlParameter
                ' Holds one condition per parameter; the conditions are joined with AND below.
                Dim lstrWhere As New List(Of String)

                strSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OPERATORACCESS]"
                ' Each parameter's name doubles as its column name, so every name must match a
                ' column of OPERATORACCESS or the server rejects the query.
                For Each spParam In aspParams
                    ' Without the leading @ the generated condition would not refer to the
                    ' parameter, so the name is checked first. This ApplicationException is raised
                    ' inside the Try and comes out wrapped by the general Catch. A Nothing entry
                    ' in the array also fails here and is wrapped the same way.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Trim strips @ from both ends, so "@fldAccessID" produces the condition
                    ' "[fldAccessID] = @fldAccessID".
                    lstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' With parameters for both key columns the text ends "WHERE [fldOperatorCode] =
                ' @fldOperatorCode AND [fldAccessID] = @fldAccessID". With an empty array no WHERE
                ' is added and every row is returned.
                If lstrWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstrWhere.ToArray(), " AND ")

                Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 5
                    ' The caller's own SqlParameter instances are added here. A SqlParameter can
                    ' sit in only one SqlParameterCollection, so passing an instance still held by
                    ' another command makes AddRange throw.
                    cmCommand.Parameters.AddRange(aspParams)
                    Using adAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        Dim dtDataTable As New clsDtOPERATORACCESS
                        adAdapter.Fill(dtDataTable)
                        Return dtDataTable
                    End Using
                End Using
            Catch eThreadAbort As Threading.ThreadAbortException
                trcPerformance.Exception(eThreadAbort)
                Throw
            Catch e As Exception
                trcPerformance.Exception(e)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataTable: Error retrieving data from table ""OPERATORACCESS"": " & e.Message, e)
            End Try
        End Using  ' trc
    End Function ' GetDataTable

    ''' <summary> Gets a sorted DataTable for the \"OPERATORACCESS\" table. </summary>
    ''' <param name="scConnection">Required: A valid SqlConnection object.</param>
    ''' <param name="aspParams">Required. Zero or more instances of SqlParameter.</param>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtOPERATORACCESS
        Using trcPerformance As New TraceObject()
            Try
                Dim strSQL As String
                Dim spParam As SqlClient.SqlParameter
                Dim lstrWhere As New List(Of String)

                strSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OPERATORACCESS]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstrWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstrWhere.ToArray(), " AND ")
                ' ORDER BY must follow the WHERE clause, so it is appended last. The sort text is
                ' validated here, before any command is created, so a bad sort string fails
                ' without touching the connection.
                strSQL &= " ORDER BY " & strCheckedOrderBy(strOrderBy)

                Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 5
                    cmCommand.Parameters.AddRange(aspParams)
                    Using adAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        Dim dtDataTable As New clsDtOPERATORACCESS
                        adAdapter.Fill(dtDataTable)
                        Return dtDataTable
                    End Using
                End Using
            Catch eThreadAbort As Threading.ThreadAbortException
                trcPerformance.Exception(eThreadAbort)
                Throw
            Catch e As Exception
                trcPerformance.Exception(e)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataTable: Error retrieving data from table ""OPERATORACCESS"": " & e.Message, e)
            End Try
        End Using  ' trc
    End Function ' GetDataTableSort

    ''' <summary> Gets an unsorted DataTable for the \"OPERATORACCESS\" table. </summary>
    ''' <param name="scConnection">Required: A valid SqlConnection object.</param>
    ''' <param name="aspParams">Required. Zero or more instances of SqlParameter.</param>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtOPERATORACCESS
        Using trcPerformance As New TraceObject()
            Try
                Dim strSQL As String
                Dim spParam As SqlClient.SqlParameter
                Dim lstrWhere As New List(Of String)

                strSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OPERATORACCESS]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' A String value is compared with LIKE, so the caller puts any % or _
                    ' wildcards into the value itself; for example, "A%" matches values beginning
                    ' with A. A value of any other type, including Nothing or DBNull, is compared
                    ' with = as in GetDataTable.
                    If TypeOf spParam.Value Is String Then
                        lstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstrWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstrWhere.ToArray(), " AND ")

                Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 5
                    cmCommand.Parameters.AddRange(aspParams)
                    Using adAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        Dim dtDataTable As New clsDtOPERATORACCESS
                        adAdapter.Fill(dtDataTable)
                        Return dtDataTable
                    End Using
                End Using
            Catch eThreadAbort As Threading.ThreadAbortException
                trcPerformance.Exception(eThreadAbort)
                Throw
            Catch e As Exception
                trcPerformance.Exception(e)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataTable: Error retrieving data from table ""OPERATORACCESS"": " & e.Message, e)
            End Try
        End Using  ' trc
    End Function ' GetDataTableLike

    ''' <summary> Gets a sorted DataTable for the \"OPERATORACCESS\" table. </summary>
    ''' <param name="scConnection">Required: A valid SqlConnection object.</param>
    ''' <param name="aspParams">Required. Zero or more instances of SqlParameter.</param>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDtOPERATORACCESS
        Using trcPerformance As New TraceObject()
            Try
                Dim strSQL As String
                Dim spParam As SqlClient.SqlParameter
                Dim lstrWhere As New List(Of String)

                strSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OPERATORACCESS]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Same LIKE-or-equals choice as GetDataTableLike, made separately for each
                    ' parameter from the runtime type of its Value.
                    If TypeOf spParam.Value Is String Then
                        lstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstrWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstrWhere.ToArray(), " AND ")
                ' For one string parameter named @fldAccessID and the order "fldOperatorCode
                ' DESC", the text ends "WHERE [fldAccessID] LIKE @fldAccessID ORDER BY
                ' fldOperatorCode DESC".
                strSQL &= " ORDER BY " & strCheckedOrderBy(strOrderBy)

                Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 5
                    cmCommand.Parameters.AddRange(aspParams)
                    Using adAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        Dim dtDataTable As New clsDtOPERATORACCESS
                        adAdapter.Fill(dtDataTable)
                        Return dtDataTable
                    End Using
                End Using
            Catch eThreadAbort As Threading.ThreadAbortException
                trcPerformance.Exception(eThreadAbort)
                Throw
            Catch e As Exception
                trcPerformance.Exception(e)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataTable: Error retrieving data from table ""OPERATORACCESS"": " & e.Message, e)
            End Try
        End Using  ' trc
    End Function ' GetDataTableLikeSort

    ''' <summary> Gets an unsorted DataTable for the \"OPERATORACCESS\" table. </summary>
    ''' <param name="scConnection">Required: A valid SqlConnection object.</param>
    ''' <param name="lngfldAccessID">Required: The value for the fldAccessID field.</param>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlClient.SqlConnection, ByVal shtfldOperatorCode As Short, ByVal lngfldAccessID As Long) As clsDtOPERATORACCESS
        Using trcPerformance As New TraceObject()
            Try
                ' Same fixed key match as GetDataRow, but all matching rows are returned as a
                ' table, which is empty rather than Nothing when nothing matches.
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OPERATORACCESS] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID"
                Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 5
                    cmCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    cmCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    Using adAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        Dim dtDataTable As New clsDtOPERATORACCESS
                        adAdapter.Fill(dtDataTable)
                        Return dtDataTable
                    End Using
                End Using
            Catch eThreadAbort As Threading.ThreadAbortException
                trcPerformance.Exception(eThreadAbort)
                Throw
            Catch e As Exception
                trcPerformance.Exception(e)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataTable: Error retrieving data from table ""OPERATORACCESS"": " & e.Message, e)
            End Try
        End Using  ' trc
    End Function ' GetDataTable
    ''' <summary> Gets a sorted DataTable for the \"OPERATORACCESS\" table. </summary>
    ''' <param name="scConnection">Required: A valid SqlConnection object.</param>
    ''' <param name="lngfldAccessID">Required: The value for the fldAccessID field.</param>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal shtfldOperatorCode As Short, ByVal lngfldAccessID As Long) As clsDtOPERATORACCESS
        Using trcPerformance As New TraceObject()
            Try
                ' The validated order clause comes after the fixed two-key WHERE, so it can only
                ' change the result when the pair matches more than one row.
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OPERATORACCESS] WHERE [fldOperatorCode] = @fldOperatorCode AND [fldAccessID] = @fldAccessID ORDER BY " & strCheckedOrderBy(strOrderBy)
                Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 5
                    cmCommand.Parameters.AddWithValue("@fldOperatorCode", shtfldOperatorCode)
                    cmCommand.Parameters.AddWithValue("@fldAccessID", lngfldAccessID)
                    Using adAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        Dim dtDataTable As New clsDtOPERATORACCESS
                        adAdapter.Fill(dtDataTable)
                        Return dtDataTable
                    End Using
                End Using
            Catch eThreadAbort As Threading.ThreadAbortException
                trcPerformance.Exception(eThreadAbort)
                Throw
            Catch e As Exception
                trcPerformance.Exception(e)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataTable: Error retrieving data from table ""OPERATORACCESS"": " & e.Message, e)
            End Try
        End Using  ' trc
    End Function ' GetDataTableSort

    ''' <summary> Gets an unsorted DataSet for the \"OPERATORACCESS\" table. </summary>
    ''' <param name="scConnection">Required.</param>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection) As clsDsOPERATORACCESS
        Using trcPerformance As New TraceObject()
            Try
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OPERATORACCESS]"
                Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 5
                    Using adAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        ' The data set is the return value, so it is created outside any Using and
                        ' the caller takes it over.
                        Dim dsDataSet As New clsDsOPERATORACCESS
                        ' Fill loads the rows into the set's table named "OPERATORACCESS" and
                        ' creates that table if the set has none by that name, so this name must
                        ' match the typed set's table for its accessors to see the rows.
                        adAdapter.Fill(dsDataSet, "OPERATORACCESS")
                        Return dsDataSet
                    End Using
                End Using
            Catch eThreadAbort As Threading.ThreadAbortException
                trcPerformance.Exception(eThreadAbort)
                Throw
            Catch e As Exception
                trcPerformance.Exception(e)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataSet: Error retrieving data from table ""OPERATORACCESS"": " & e.Message, e)
            End Try
        End Using  ' trc
    End Function ' GetDataSet

    ''' <summary> Gets a sorted DataSet for the \"OPERATORACCESS\" table. </summary>
    ''' <param name="scConnection">Required.</param>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection) As clsDsOPERATORACCESS
        Using trcPerformance As New TraceObject()
            Try
                ' Same checked ORDER BY as GetDataTableSort; only the container that receives the
                ' rows differs.
                Dim strSQL As String = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OPERATORACCESS] ORDER BY " & strCheckedOrderBy(strOrderBy)
                Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 5
                    Using adAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        Dim dsDataSet As New clsDsOPERATORACCESS
                        adAdapter.Fill(dsDataSet, "OPERATORACCESS")
                        Return dsDataSet
                    End Using
                End Using
            Catch eThreadAbort As Threading.ThreadAbortException
                trcPerformance.Exception(eThreadAbort)
                Throw
            Catch e As Exception
                trcPerformance.Exception(e)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataSet: Error retrieving data from table ""OPERATORACCESS"": " & e.Message, e)
            End Try
        End Using  ' trc
    End Function ' GetDataSetSort

    ''' <summary> Gets an unsorted DataSet for the \"OPERATORACCESS\" table. </summary>
    ''' <param name="scConnection">Required: A valid SqlConnection object.</param>
    ''' <param name="aspParams">Required. Zero or more instances of SqlParameter.</param>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsOPERATORACCESS
        Using trcPerformance As New TraceObject()
            Try
                Dim strSQL As String
                Dim spParam As SqlClient.SqlParameter
                Dim lstrWhere As New List(Of String)

                strSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OPERATORACCESS]"
                ' Builds the same equality-only WHERE clause as the GetDataTable overload that
                ' takes parameters.
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstrWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstrWhere.ToArray(), " AND ")

                Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 5
                    ' The parameters are attached only after the SQL text is complete. Their names
                    ' match the placeholders because the text was built from those same names.
                    cmCommand.Parameters.AddRange(aspParams)
                    Using adAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        Dim dsDataSet As New clsDsOPERATORACCESS
                        adAdapter.Fill(dsDataSet, "OPERATORACCESS")
                        Return dsDataSet
                    End Using
                End Using
            Catch eThreadAbort As Threading.ThreadAbortException
                trcPerformance.Exception(eThreadAbort)
                Throw
            Catch e As Exception
                trcPerformance.Exception(e)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataSet: Error retrieving data from table ""OPERATORACCESS"": " & e.Message, e)
            End Try
        End Using  ' trc
    End Function ' GetDataSet

    ''' <summary> Gets a sorted DataSet for the \"OPERATORACCESS\" table. </summary>
    ''' <param name="scConnection">Required: A valid SqlConnection object.</param>
    ''' <param name="aspParams">Required. Zero or more instances of SqlParameter.</param>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsOPERATORACCESS
        Using trcPerformance As New TraceObject()
            Try
                Dim strSQL As String
                Dim spParam As SqlClient.SqlParameter
                Dim lstrWhere As New List(Of String)

                strSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OPERATORACCESS]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    lstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If lstrWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstrWhere.ToArray(), " AND ")
                ' Sorting is appended after any WHERE clause, and the sort string is checked
                ' before the command exists.
                strSQL &= " ORDER BY " & strCheckedOrderBy(strOrderBy)

                Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 5
                    cmCommand.Parameters.AddRange(aspParams)
                    Using adAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        Dim dsDataSet As New clsDsOPERATORACCESS
                        adAdapter.Fill(dsDataSet, "OPERATORACCESS")
                        Return dsDataSet
                    End Using
                End Using
            Catch eThreadAbort As Threading.ThreadAbortException
                trcPerformance.Exception(eThreadAbort)
                Throw
            Catch e As Exception
                trcPerformance.Exception(e)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataSet: Error retrieving data from table ""OPERATORACCESS"": " & e.Message, e)
            End Try
        End Using  ' trc
    End Function ' GetDataSetSort

    ''' <summary> Gets an unsorted DataSet for the \"OPERATORACCESS\" table. </summary>
    ''' <param name="scConnection">Required: A valid SqlConnection object.</param>
    ''' <param name="aspParams">Required. Zero or more instances of SqlParameter.</param>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter) As clsDsOPERATORACCESS
        Using trcPerformance As New TraceObject()
            Try
                Dim strSQL As String
                Dim spParam As SqlClient.SqlParameter
                Dim lstrWhere As New List(Of String)

                strSQL = "SELECT [fldOperatorCode], [fldAccessID], [fldOperatorAccessGranted] FROM [OPERATORACCESS]"
                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' String values use LIKE and all other values use =, exactly as in
                    ' GetDataTableLike; only the container differs.
                    If TypeOf spParam.Value Is String Then
                        lstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstrWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If lstrWhere.Count > 0 Then strSQL &= " WHERE " & Join(lstrWhere.ToArray(), " AND ")

                Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    cmCommand.CommandTimeout = 5
                    cmCommand.Parameters.AddRange(aspParams)
                    Using adAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        Dim dsDataSet As New clsDsOPERATORACCESS
                        adAdapter.Fill(dsDataSet, "OPERATORACCESS")
                        Return dsDataSet
                    End Using
                End Using
            Catch eThreadAbort As Threading.ThreadAbortException
                trcPerformance.Exception(eThreadAbort)
                Throw
            Catch e As Exception
                trcPerformance.Exception(e)
                Throw New ApplicationException("clsDbOPERATORACCESS.GetDataSet: Error retrieving data from table ""OPERATORACCESS"": " & e.Message, e)
            End Try
        End Using  ' trc
    End Function ' GetDataSetLike

    ''' <summary> Accepts only a list of this table's columns, each optionally followed by ASC or DESC. </summary>
    Private Shared Function strCheckedOrderBy(ByVal strOrderBy As String) As String
        ' The whitelist of columns a sort item may name. A column added to the SELECT lists cannot
        ' be sorted on until it is also listed here.
        Dim astrColumns() As String = {"fldOperatorCode", "fldAccessID", "fldOperatorAccessGranted"}
        ' A Nothing order is treated as empty text. Splitting empty text yields one empty item,
        ' which then fails the word-count check, so Nothing, "", and a trailing comma as in
        ' "fldAccessID," all throw.
        For Each strItem As String In If(strOrderBy, "").Split(","c)
            ' Spaces and tabs separate the words of an item, and RemoveEmptyEntries collapses runs
            ' of them, so "fldAccessID   desc" gives exactly two words.
            Dim astrWords() As String = strItem.Trim().Split(New Char() {" "c, ControlChars.Tab}, StringSplitOptions.RemoveEmptyEntries)
            ' An item must have one or two words, and its first word, with square brackets
            ' stripped from either end, must equal a listed column ignoring case, so
            ' "[FLDACCESSID]" passes.
            Dim blnValid As Boolean = astrWords.Length >= 1 AndAlso astrWords.Length <= 2 AndAlso astrColumns.Contains(astrWords(0).Trim("["c, "]"c), StringComparer.OrdinalIgnoreCase)
            ' A second word must be ASC or DESC in any letter case; any other word makes the item
            ' invalid, as does a third word through the length check above.
            If blnValid AndAlso astrWords.Length = 2 Then blnValid = astrWords(1).ToUpper() = "ASC" OrElse astrWords(1).ToUpper() = "DESC"
            ' The first bad item stops the check, and the message quotes the whole order string,
            ' not just the failing item.
            If Not blnValid Then Throw New ApplicationException("Invalid sort order: " & strOrderBy)
        Next
        ' The input is returned unchanged rather than rebuilt, so the caller's brackets, case and
        ' spacing reach the SQL text; for example, "fldAccessID DESC, [fldOperatorCode]" passes
        ' and is appended exactly as written.
        Return strOrderBy
    End Function ' strCheckedOrderBy

#End Region


End Class

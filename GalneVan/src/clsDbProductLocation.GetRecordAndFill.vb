' Reads rows of the ProductLocation table through SqlDataAdapter.Fill, always selecting the same
' three columns under the table name "ProductLocation". GetRecord and GetRecordLike return a new
' clsDsProductLocation read on the caller's connection and transaction. The Fill family appends
' into a DataSet the caller supplies, either over a connection opened here from
' g_strConnectionString or over a connection the caller passes in. Rows are filtered by a fixed
' ID, by a WHERE clause built from SqlParameter names, or not at all, and some overloads add a
' caller-written ORDER BY. Every method runs inside a modPerformance.TraceObject and hands any
' exception to it before rethrowing.
Imports System.Data.SqlClient
Imports System.Threading
Partial Public NotInheritable Class clsDbProductLocation

#Region "Declarations"
#End Region

#Region "Load"
    ''' <summary>
    ''' Returns a new clsDsProductLocation holding the rows whose fldProductLocationID equals the
    ''' given value. An ID with no row gives an empty ProductLocation table, not Nothing or an
    ''' error. The connection is neither opened nor closed here: SqlDataAdapter.Fill opens a closed
    ''' connection for the call and closes it again, but leaves an open one open.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldProductLocationID As Long) As clsDsProductLocation
        ' The trace object spans the whole call, including both catch blocks, so it receives any
        ' exception before the Using block disposes it.
        Using clsEtx As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation] WHERE [fldProductLocationID] = @fldProductLocationID"

                ' Passing stTransaction enlists the command in the caller's transaction. SqlClient
                ' rejects a command without it when the connection has a pending local
                ' transaction. Nothing is acceptable when no transaction is open.
                Using clsCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' Sixty seconds instead of the SqlClient default of 30. A timeout arrives as a
                    ' SqlException and is wrapped by the general catch below.
                    clsCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Long, so the ID travels as a
                    ' bigint parameter and is never concatenated into the SQL text.
                    clsCommand.Parameters.AddWithValue("@fldProductLocationID", lngfldProductLocationID)

                    Using clsAdapter As New SqlDataAdapter(clsCommand)
                        Dim clsRetVal As New clsDsProductLocation

                        ' The result set goes into the table named "ProductLocation", which the
                        ' adapter adds if the dataset has no table by that name.
                        clsAdapter.Fill(clsRetVal, "ProductLocation")

                        ' Returning from inside the Using blocks still disposes the adapter and
                        ' the command. The dataset itself is not disposed and passes to the
                        ' caller.
                        Return clsRetVal
                    End Using
                End Using
            Catch exThreadAbort As ThreadAbortException
                ' A ThreadAbortException is reported and rethrown as it is, so it is not wrapped
                ' in an ApplicationException like the general case below.
                clsEtx.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsEtx.Exception(ex)
                ' Any other failure, such as a SQL error or a timeout, reaches the caller as an
                ' ApplicationException. Its message embeds the original message, and its
                ' InnerException is the original exception.
                Throw New ApplicationException("clsDbProductLocation.GetRecord: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Filters by any combination of columns using equality, taking each parameter's name without
    ''' its '@' as the column name and joining the conditions with AND. With no parameters there is
    ''' no WHERE clause and every row is returned. It uses the caller's connection and transaction
    ''' and returns a new dataset, like the ID overload.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDsProductLocation
        Using clsEtx As New modPerformance.TraceObject
            Try
                ' Holds one condition per parameter, in the order the parameters were passed.
                Dim aryWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
                Dim spParam As SqlParameter

                For Each spParam In aspParams
                    ' This check runs inside the Try, so a bad name reaches the caller through the
                    ' general catch. The caller sees "clsDbProductLocation.GetRecord: Error
                    ' retrieving data ...: Parameter name missing leading '@'. Parameter:
                    ' fldProductLocationID". Passing Nothing as the whole array fails in the For
                    ' Each and is wrapped the same way.
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' Trim removes '@' from both ends, so "@fldProductLocationActive" yields
                    ' "[fldProductLocationActive] = @fldProductLocationActive". A name that is not
                    ' a column of ProductLocation makes the query fail on the server, and that
                    ' failure is wrapped below.
                    aryWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next spParam

                ' The WHERE keyword is added only when there is a condition, so the SQL stays
                ' valid with no parameters. Parameters @fldProductLocationActive and
                ' @fldProductLocationDescription give "WHERE [fldProductLocationActive] =
                ' @fldProductLocationActive AND [fldProductLocationDescription] =
                ' @fldProductLocationDescription".
                If aryWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
                End If

                Using clsCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    clsCommand.CommandTimeout = 60
                    ' The caller's own SqlParameter objects are added, so the placeholders built
                    ' above match them by name. SqlClient rejects a parameter that already belongs
                    ' to another command's collection, including one used in an earlier call. Each
                    ' call therefore needs its own instances.
                    clsCommand.Parameters.AddRange(aspParams)

                    Using clsAdapter As New SqlDataAdapter(clsCommand)
                        Dim clsRetVal As New clsDsProductLocation

                        ' This gives the same shape as the ID overload, and no matching rows
                        ' leaves the table empty.
                        clsAdapter.Fill(clsRetVal, "ProductLocation")

                        Return clsRetVal
                    End Using
                End Using
            Catch exThreadAbort As ThreadAbortException
                clsEtx.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsEtx.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.GetRecord: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Works like the parameter overload of GetRecord, except that string-valued parameters are
    ''' compared with LIKE. The caller therefore puts any wildcards into the value itself.
    ''' Non-string values, including DBNull, still use '='.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams As SqlParameter()) As clsDsProductLocation
        Using clsEtx As New modPerformance.TraceObject
            Try
                Dim aryWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
                Dim spParam As SqlParameter

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The test uses the runtime type of Value. A string "Shelf%" for
                    ' @fldProductLocationDescription gives "[fldProductLocationDescription] LIKE
                    ' @fldProductLocationDescription", which matches descriptions starting with
                    ' "Shelf". A Boolean for @fldProductLocationActive gives an '=' condition.
                    If TypeOf spParam.Value Is String Then
                        aryWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aryWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next spParam

                If aryWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
                End If

                Using clsCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    clsCommand.CommandTimeout = 60
                    ' The parameter values are bound unchanged, so '%' and '_' in a string act as
                    ' LIKE wildcards on the server.
                    clsCommand.Parameters.AddRange(aspParams)

                    Using clsAdapter As New SqlDataAdapter(clsCommand)
                        Dim clsRetVal As New clsDsProductLocation

                        clsAdapter.Fill(clsRetVal, "ProductLocation")

                        Return clsRetVal
                    End Using
                End Using
            Catch exThreadAbort As ThreadAbortException
                clsEtx.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsEtx.Exception(ex)
                ' Failures here are wrapped with the same message prefix as GetRecord.
                Throw New ApplicationException("clsDbProductLocation.GetRecord: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Loads every row of ProductLocation into the caller's DataSet over a connection opened here,
    ''' so it takes part in no caller transaction. Rows are added to any existing "ProductLocation"
    ''' table. When that table has a primary key, rows with matching keys are refreshed instead of
    ''' duplicated.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)
        Using clsEtx As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"

                ' The Using block closes the connection on every exit path, including exceptions,
                ' which the explicit Close below does not reach.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' The connection is opened explicitly here, so the adapter leaves it open and
                    ' the Close below is what ends it on the normal path.
                    scConnection.Open()

                    Using clsCommand As New SqlCommand(strSQL, scConnection)
                        clsCommand.CommandTimeout = 60

                        Using clsAdapter As New SqlDataAdapter(clsCommand)
                            ' The adapter executes the query and appends the rows to the caller's
                            ' DataSet under the table name "ProductLocation".
                            clsAdapter.Fill(dsDataSet, "ProductLocation")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch exThreadAbort As ThreadAbortException
                clsEtx.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsEtx.Exception(ex)
                ' The caller's DataSet may already hold rows added before the failure, because
                ' nothing here removes them.
                Throw New ApplicationException("clsDbProductLocation.Fill: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' strOrderBy is put into the SQL exactly as written, so it must be a complete ORDER BY
    ''' list such as "[fldProductLocationDescription] ASC".
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)
        Using clsEtx As New modPerformance.TraceObject
            Try
                ' An empty or Nothing strOrderBy becomes "ORDER BY (SELECT NULL)", which keeps the
                ' statement valid but imposes no order, so rows arrive in whatever order the
                ' server chooses. A value such as "[fldProductLocationDescription] DESC" sorts
                ' them before they are added.
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using clsCommand As New SqlCommand(strSQL, scConnection)
                        clsCommand.CommandTimeout = 60

                        Using clsAdapter As New SqlDataAdapter(clsCommand)
                            clsAdapter.Fill(dsDataSet, "ProductLocation")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch exThreadAbort As ThreadAbortException
                clsEtx.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsEtx.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.Fill: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Uses the same equality filter as the parameter overload of GetRecord. The results go into
    ''' the caller's DataSet over a connection opened here, instead of into a new dataset on the
    ''' caller's connection.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams As SqlParameter())
        Using clsEtx As New modPerformance.TraceObject
            Try
                Dim aryWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
                Dim spParam As SqlParameter

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The column name comes from the parameter name, so "@fldProductLocationID"
                    ' filters on [fldProductLocationID].
                    aryWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next spParam

                If aryWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using clsCommand As New SqlCommand(strSQL, scConnection)
                        clsCommand.CommandTimeout = 60
                        ' The parameters are attached after the SQL text is complete. They are
                        ' bound only when the adapter executes the command.
                        clsCommand.Parameters.AddRange(aspParams)

                        Using clsAdapter As New SqlDataAdapter(clsCommand)
                            clsAdapter.Fill(dsDataSet, "ProductLocation")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch exThreadAbort As ThreadAbortException
                clsEtx.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsEtx.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.Fill: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Combines the equality filter with the caller's ordering on a connection opened here.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams As SqlParameter())
        Using clsEtx As New modPerformance.TraceObject
            Try
                Dim aryWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
                Dim spParam As SqlParameter

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    aryWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next spParam

                If aryWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
                End If
                ' ORDER BY is appended only after the WHERE clause, because SQL requires that
                ' order. With no parameters the statement becomes "... FROM [ProductLocation]
                ' ORDER BY ..." over all rows.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using clsCommand As New SqlCommand(strSQL, scConnection)
                        clsCommand.CommandTimeout = 60
                        clsCommand.Parameters.AddRange(aspParams)

                        Using clsAdapter As New SqlDataAdapter(clsCommand)
                            clsAdapter.Fill(dsDataSet, "ProductLocation")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch exThreadAbort As ThreadAbortException
                clsEtx.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsEtx.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.Fill: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The LIKE counterpart of the parameter overload of Fill, appending into the caller's DataSet
    ''' on its own connection.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams As SqlParameter())
        Using clsEtx As New modPerformance.TraceObject
            Try
                Dim aryWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
                Dim spParam As SqlParameter

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The choice is made per parameter, so one call can mix a pattern on the
                    ' description with an exact match on the active flag.
                    If TypeOf spParam.Value Is String Then
                        aryWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aryWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next spParam

                If aryWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using clsCommand As New SqlCommand(strSQL, scConnection)
                        clsCommand.CommandTimeout = 60
                        clsCommand.Parameters.AddRange(aspParams)

                        Using clsAdapter As New SqlDataAdapter(clsCommand)
                            clsAdapter.Fill(dsDataSet, "ProductLocation")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch exThreadAbort As ThreadAbortException
                clsEtx.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsEtx.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.Fill: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams As SqlParameter())
        Using clsEtx As New modPerformance.TraceObject
            Try
                Dim aryWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
                Dim spParam As SqlParameter

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    If TypeOf spParam.Value Is String Then
                        aryWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        aryWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next spParam

                If aryWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
                End If
                ' This is appended after the WHERE list, with the same (SELECT NULL) fallback as
                ' the other sorting overloads.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using clsCommand As New SqlCommand(strSQL, scConnection)
                        clsCommand.CommandTimeout = 60
                        clsCommand.Parameters.AddRange(aspParams)

                        Using clsAdapter As New SqlDataAdapter(clsCommand)
                            clsAdapter.Fill(dsDataSet, "ProductLocation")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch exThreadAbort As ThreadAbortException
                clsEtx.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsEtx.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.Fill: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The fixed-ID counterpart of GetRecord, which appends into the caller's DataSet over a
    ''' connection opened here. An ID with no row adds nothing and raises no error.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal lngfldProductLocationID As Long)
        Using clsEtx As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation] WHERE [fldProductLocationID] = @fldProductLocationID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using clsCommand As New SqlCommand(strSQL, scConnection)
                        clsCommand.CommandTimeout = 60
                        ' The placeholder in the SQL text above must keep exactly this name, or
                        ' the server reports an undeclared variable.
                        clsCommand.Parameters.AddWithValue("@fldProductLocationID", lngfldProductLocationID)

                        Using clsAdapter As New SqlDataAdapter(clsCommand)
                            clsAdapter.Fill(dsDataSet, "ProductLocation")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch exThreadAbort As ThreadAbortException
                clsEtx.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsEtx.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.Fill: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' With a single-ID filter, the ORDER BY changes the result only when several rows share that
    ''' ID. An empty strOrderBy gives the (SELECT NULL) form.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal lngfldProductLocationID As Long)
        Using clsEtx As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation] WHERE [fldProductLocationID] = @fldProductLocationID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()

                    Using clsCommand As New SqlCommand(strSQL, scConnection)
                        clsCommand.CommandTimeout = 60
                        clsCommand.Parameters.AddWithValue("@fldProductLocationID", lngfldProductLocationID)

                        Using clsAdapter As New SqlDataAdapter(clsCommand)
                            clsAdapter.Fill(dsDataSet, "ProductLocation")
                        End Using
                    End Using

                    scConnection.Close()
                End Using
            Catch exThreadAbort As ThreadAbortException
                clsEtx.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsEtx.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.Fill: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Reads all rows over the caller's connection without setting a transaction. If that
    ''' connection has a pending local transaction, SqlClient refuses to execute the command. The
    ''' adapter opens a closed connection and closes it after the fill, and an open one stays open.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
        Using clsEtx As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"

                ' The connection is not wrapped in Using, so this method never disposes it, and it
                ' stays owned by the caller.
                Using clsCommand As New SqlCommand(strSQL, scConnection)
                    clsCommand.CommandTimeout = 60

                    Using clsAdapter As New SqlDataAdapter(clsCommand)
                        clsAdapter.Fill(dsDataSet, "ProductLocation")
                    End Using
                End Using
            Catch exThreadAbort As ThreadAbortException
                clsEtx.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsEtx.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.Fill: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
        Using clsEtx As New modPerformance.TraceObject
            Try
                ' The caller's ordering is applied to every row, since this overload has no
                ' filter.
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using clsCommand As New SqlCommand(strSQL, scConnection)
                    clsCommand.CommandTimeout = 60

                    Using clsAdapter As New SqlDataAdapter(clsCommand)
                        clsAdapter.Fill(dsDataSet, "ProductLocation")
                    End Using
                End Using
            Catch exThreadAbort As ThreadAbortException
                clsEtx.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsEtx.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.Fill: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Equality filter on the caller's connection without a transaction. The same '@' rule and
    ''' column-name mapping apply as in the other parameter overloads.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter())
        Using clsEtx As New modPerformance.TraceObject
            Try
                Dim aryWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
                Dim spParam As SqlParameter

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    aryWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next spParam

                If aryWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
                End If

                Using clsCommand As New SqlCommand(strSQL, scConnection)
                    clsCommand.CommandTimeout = 60
                    ' The caller's SqlParameter objects join this command's collection, so fresh
                    ' instances are needed for each call.
                    clsCommand.Parameters.AddRange(aspParams)

                    Using clsAdapter As New SqlDataAdapter(clsCommand)
                        clsAdapter.Fill(dsDataSet, "ProductLocation")
                    End Using
                End Using
            Catch exThreadAbort As ThreadAbortException
                clsEtx.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsEtx.Exception(ex)
                Throw New ApplicationException("clsDbProductLocation.Fill: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' The most general equality form. It builds the WHERE clause from the parameters, appends the
    ''' caller's ORDER BY, and fills over the caller's connection without a transaction.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams As SqlParameter())
        Using clsEtx As New modPerformance.TraceObject
            Try
                Dim aryWhere As New List(Of String)
                Dim strSQL As String = "SELECT [fldProductLocationID], [fldProductLocationDescription], [fldProductLocationActive] FROM [ProductLocation]"
                Dim spParam As SqlParameter

                For Each spParam In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    aryWhere.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next spParam

                If aryWhere.Count > 0 Then
                    strSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
                End If
                ' An empty strOrderBy falls back to (SELECT NULL), so the statement stays valid
                ' without a defined order.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using clsCommand As New SqlCommand(strSQL, scConnection)
                    clsCommand.CommandTimeout = 60
                    clsCommand.Parameters.AddRange(aspParams)

                    Using clsAdapter As New SqlDataAdapter(clsCommand)
                        clsAdapter.Fill(dsDataSet, "ProductLocation")
                    End Using
                End Using
            Catch exThreadAbort As ThreadAbortException
                clsEtx.Exception(exThreadAbort)
                Throw

            Catch ex As Exception
                clsEtx.Exception(ex)
                ' Failures here are wrapped under the same "clsDbProductLocation.Fill" prefix used
                ' by every Fill and FillSort overload.
                Throw New ApplicationException("clsDbProductLocation.Fill: Error retrieving data from table ""ProductLocation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region
End Class

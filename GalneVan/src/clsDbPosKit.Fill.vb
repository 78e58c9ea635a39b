' Loads rows of the PosKit table into a caller's DataSet through a family of Shared overloads that
' all select the same fifteen columns and all fill a DataTable named "PosKit". The overloads vary
' in three ways: the filter (none, equality on caller-supplied SqlParameters, LIKE for
' string-valued parameters, or a single PosKitID), whether an ORDER BY list is appended, and
' whether the method opens its own connection from g_strConnectionString or runs on one the caller
' passes in. Each builds its SQL text, runs it through a SqlDataAdapter, and on failure passes the
' exception to a TraceObject. It then rethrows: thread aborts pass through unchanged, and every
' other exception is wrapped in an ApplicationException. The methods read g_strConnectionString
' but keep no state of their own between calls.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosKit
    ''' <summary>
    ''' Filtered load on a connection of its own: each SqlParameter becomes one equality test joined
    ''' with AND, so the parameter name, minus its '@', must be a PosKit column name. Passing no
    ''' parameters selects the whole table.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        ' The Using block covers the whole method, so the trace object is disposed on both the
        ' normal and the exception path.
        Using ttTrace As New TraceObject
            Try
                'Variables
                Dim strSQL As String
                ' Collects one "[Column] = @Column" fragment per parameter, in the order the
                ' parameters were passed.
                Dim lstWhereClauses As New List(Of String)

                'Build the SQL string

                strSQL = _
                    "SELECT " & _
                    "[PosKitID], " & _
                    "[ProductCode], " & _
                    "[PosKitDescription], " & _
                    "[PosKitAltDescription], " & _
                    "[PosKitStartDate], " & _
                    "[PosKitEndDate], " & _
                    "[PosKitDateDependent], " & _
                    "[PosKitCost], " & _
                    "[PosKitAllowInterchange], " & _
                    "[PosKitIsActive], " & _
                    "[PosKitCreated], " & _
                    "[PosKitModified], " & _
                    "[PosKitForeColor], " & _
                    "[PosKitBackColor], " & _
                    "[PosKitSortOrder] " & _
                    "FROM [PosKit]"

                'Add WHERE clauses if required
                For Each objParam In aspParams
                    ' The name is used twice, once as a column name and once as the placeholder,
                    ' and a SqlCommand placeholder needs the '@'. This exception is thrown inside
                    ' the Try, so the caller receives it wrapped again by the generic catch below.
                    If Not objParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    End If
                    ' Trim removes '@' from both ends of the name. For example, "@ProductCode"
                    ' yields "[ProductCode] = @ProductCode", and the same SqlParameter object then
                    ' supplies the value for that placeholder.
                    lstWhereClauses.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
                Next
                ' With no parameters the WHERE keyword is left out entirely. Two parameters
                ' @ProductCode and @PosKitIsActive produce " WHERE [ProductCode] = @ProductCode
                ' AND [PosKitIsActive] = @PosKitIsActive".
                If lstWhereClauses.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstWhereClauses.ToArray, " AND ")
                End If

                'Execute the SELECT statement
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' This overload owns its connection: it is opened here and disposed by the
                    ' surrounding Using even if the query throws.
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' Sixty seconds, double the SqlCommand default of 30. A query that runs
                        ' longer surfaces as a SqlException, which is wrapped below.
                        scCommand.CommandTimeout = 60
                        ' The caller's SqlParameter objects are attached to this command as they
                        ' are, not copied. A SqlParameter can belong to only one parameter
                        ' collection at a time, so pass new parameter objects on each call rather
                        ' than reusing ones from an earlier command.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            ' Fill creates the "PosKit" table in the DataSet if it is absent;
                            ' otherwise it adds rows to the existing table. Rows are merged by key
                            ' only when that table has a primary key, so repeated calls on a
                            ' keyless table accumulate duplicates.
                            sdaDataAdapter.Fill(dsDataSet, "PosKit")
                        End Using
                    End Using
                    ' Closing explicitly releases the connection before the Using disposes it;
                    ' Dispose would also close it.
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ' A ThreadAbortException is logged and rethrown as is, because wrapping it would
                ' not stop the runtime from raising the abort again at the end of the Catch.
                ttTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                ttTrace.Exception(ex)
                ' Everything else, including the missing-'@' error above, reaches the caller as an
                ' ApplicationException. Its message carries the original text and its
                ' InnerException carries the original exception and stack.
                Throw New ApplicationException("clsDbPosKit.Fill: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same as the filtered Fill, plus an ORDER BY. strOrderBy is added to the SQL text as given,
    ''' after the WHERE clause, so it must be a valid ORDER BY list such as "[PosKitSortOrder],
    ''' [PosKitDescription]".
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        ' Builds the same WHERE text as the filtered Fill, then appends ORDER BY as the final
        ' clause.
        Using ttTrace As New TraceObject
            Try
                'Variables
                Dim strSQL As String
                Dim lstWhereClauses As New List(Of String)

                'Build the SQL string

                strSQL = _
                    "SELECT " & _
                    "[PosKitID], " & _
                    "[ProductCode], " & _
                    "[PosKitDescription], " & _
                    "[PosKitAltDescription], " & _
                    "[PosKitStartDate], " & _
                    "[PosKitEndDate], " & _
                    "[PosKitDateDependent], " & _
                    "[PosKitCost], " & _
                    "[PosKitAllowInterchange], " & _
                    "[PosKitIsActive], " & _
                    "[PosKitCreated], " & _
                    "[PosKitModified], " & _
                    "[PosKitForeColor], " & _
                    "[PosKitBackColor], " & _
                    "[PosKitSortOrder] " & _
                    "FROM [PosKit]"

                'Add WHERE clauses if required
                For Each objParam In aspParams
                    If Not objParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    End If
                    lstWhereClauses.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
                Next
                ' The WHERE clause has to be complete before ORDER BY is appended, because SQL
                ' requires ORDER BY after WHERE. If strOrderBy is Nothing or empty, "ORDER BY
                ' (SELECT NULL)" is emitted instead: the statement stays valid, but rows come back
                ' in no defined order. A string of only spaces counts as non-empty and produces
                ' invalid SQL.
                If lstWhereClauses.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstWhereClauses.ToArray, " AND ")
                End If

                'Build the SORT
                strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Execute the SELECT statement
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The parameters are bound after the ORDER BY is built because only the
                        ' WHERE fragments refer to them; ORDER BY text is never parameterised.
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            sdaDataAdapter.Fill(dsDataSet, "PosKit")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ttTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                ttTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Fill: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Search variant of the filtered Fill: string values are matched with LIKE and all other
    ''' values with equality, still joined with AND, on a connection this method opens and closes
    ''' itself.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)
        Using ttTrace As New TraceObject
            Try
                'Variables
                Dim strSQL As String
                Dim lstWhereClauses As New List(Of String)

                'Build the SQL string

                strSQL = _
                    "SELECT " & _
                    "[PosKitID], " & _
                    "[ProductCode], " & _
                    "[PosKitDescription], " & _
                    "[PosKitAltDescription], " & _
                    "[PosKitStartDate], " & _
                    "[PosKitEndDate], " & _
                    "[PosKitDateDependent], " & _
                    "[PosKitCost], " & _
                    "[PosKitAllowInterchange], " & _
                    "[PosKitIsActive], " & _
                    "[PosKitCreated], " & _
                    "[PosKitModified], " & _
                    "[PosKitForeColor], " & _
                    "[PosKitBackColor], " & _
                    "[PosKitSortOrder] " & _
                    "FROM [PosKit]"

                'Add WHERE clauses if required
                For Each objParam In aspParams
                    If Not objParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    End If

                    ' The operator is chosen from the runtime type of Value, not from the
                    ' parameter's SqlDbType. A parameter typed NVarChar whose Value is still
                    ' Nothing therefore gets "=".
                    If TypeOf objParam.Value Is String Then
                        ' Wildcards must be in the value itself. A Value of "AB%" on @ProductCode
                        ' gives "[ProductCode] LIKE @ProductCode" and matches "AB1" and "ABX"; a
                        ' value with no wildcard behaves almost like equality.
                        lstWhereClauses.Add("[" & objParam.ParameterName.Trim("@"c) & "] LIKE " & objParam.ParameterName)
                    Else
                        ' Guids, Booleans, dates and numbers use "=". A DBNull.Value also lands
                        ' here, and with SQL Server's default ANSI_NULLS setting "= NULL" matches
                        ' no row.
                        lstWhereClauses.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
                    End If
                Next
                If lstWhereClauses.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstWhereClauses.ToArray, " AND ")
                End If

                'Execute the SELECT statement
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            sdaDataAdapter.Fill(dsDataSet, "PosKit")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ttTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                ttTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Fill: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Combines FillLike's operator choice with FillSort's ORDER BY handling, on its own
    ''' connection.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)
        Using ttTrace As New TraceObject
            Try
                'Variables
                Dim strSQL As String
                Dim lstWhereClauses As New List(Of String)

                'Build the SQL string

                strSQL = _
                    "SELECT " & _
                    "[PosKitID], " & _
                    "[ProductCode], " & _
                    "[PosKitDescription], " & _
                    "[PosKitAltDescription], " & _
                    "[PosKitStartDate], " & _
                    "[PosKitEndDate], " & _
                    "[PosKitDateDependent], " & _
                    "[PosKitCost], " & _
                    "[PosKitAllowInterchange], " & _
                    "[PosKitIsActive], " & _
                    "[PosKitCreated], " & _
                    "[PosKitModified], " & _
                    "[PosKitForeColor], " & _
                    "[PosKitBackColor], " & _
                    "[PosKitSortOrder] " & _
                    "FROM [PosKit]"

                'Add WHERE clauses if required
                For Each objParam In aspParams
                    If Not objParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    End If
                    ' Same per-type rule as FillLike. For example, @ProductCode = "K%" with
                    ' @PosKitIsActive = True yields "[ProductCode] LIKE @ProductCode AND
                    ' [PosKitIsActive] = @PosKitIsActive".
                    If TypeOf objParam.Value Is String Then
                        lstWhereClauses.Add("[" & objParam.ParameterName.Trim("@"c) & "] LIKE " & objParam.ParameterName)
                    Else
                        lstWhereClauses.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
                    End If
                Next
                ' The filter comes before the sort, so with strOrderBy "[PosKitSortOrder]" the
                ' full tail is " WHERE ... ORDER BY [PosKitSortOrder]".
                If lstWhereClauses.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstWhereClauses.ToArray, " AND ")
                End If

                'Build the SORT
                strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Execute the SELECT statement
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            sdaDataAdapter.Fill(dsDataSet, "PosKit")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ttTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                ttTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Fill: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads the rows whose PosKitID equals the given Guid on a connection of its own. Guid.Empty
    ''' is sent like any other value, not treated as "no filter".
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal guidPosKitID As Guid)
        Using ttTrace As New TraceObject
            Try
                'Variables
                Dim strSQL As String

                'Build the SQL string
                strSQL = _
                    "SELECT " & _
                    "[PosKitID], " & _
                    "[ProductCode], " & _
                    "[PosKitDescription], " & _
                    "[PosKitAltDescription], " & _
                    "[PosKitStartDate], " & _
                    "[PosKitEndDate], " & _
                    "[PosKitDateDependent], " & _
                    "[PosKitCost], " & _
                    "[PosKitAllowInterchange], " & _
                    "[PosKitIsActive], " & _
                    "[PosKitCreated], " & _
                    "[PosKitModified], " & _
                    "[PosKitForeColor], " & _
                    "[PosKitBackColor], " & _
                    "[PosKitSortOrder] " & _
                    "FROM [PosKit] " & _
                    "WHERE [PosKitID] = @PosKitID"

                'Execute the SELECT statement
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers the UniqueIdentifier type from the Guid, which
                        ' matches the fixed "@PosKitID" placeholder in the SQL text.
                        scCommand.Parameters.AddWithValue("@PosKitID", guidPosKitID)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            sdaDataAdapter.Fill(dsDataSet, "PosKit")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ttTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                ttTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Fill: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Single-ID load with an ORDER BY. The sort text is built inline in the same expression as the
    ''' rest of the SELECT, with the same (SELECT NULL) fallback when strOrderBy is empty.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal guidPosKitID As Guid)
        Using ttTrace As New TraceObject
            Try
                'Variables
                Dim strSQL As String

                'Build the SQL string
                strSQL = _
                    "SELECT " & _
                    "[PosKitID], " & _
                    "[ProductCode], " & _
                    "[PosKitDescription], " & _
                    "[PosKitAltDescription], " & _
                    "[PosKitStartDate], " & _
                    "[PosKitEndDate], " & _
                    "[PosKitDateDependent], " & _
                    "[PosKitCost], " & _
                    "[PosKitAllowInterchange], " & _
                    "[PosKitIsActive], " & _
                    "[PosKitCreated], " & _
                    "[PosKitModified], " & _
                    "[PosKitForeColor], " & _
                    "[PosKitBackColor], " & _
                    "[PosKitSortOrder] " & _
                    "FROM [PosKit] " & _
                    "WHERE [PosKitID] = @PosKitID " & _
                    "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Execute the SELECT statement
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The only parameter is the ID; strOrderBy goes into the SQL text, not
                        ' into a parameter.
                        scCommand.Parameters.AddWithValue("@PosKitID", guidPosKitID)
                        Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                            sdaDataAdapter.Fill(dsDataSet, "PosKit")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch ex As Threading.ThreadAbortException
                ttTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                ttTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Fill: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads the whole table, unfiltered, on a connection the caller owns. This method neither
    ''' opens, closes nor disposes that connection, so its lifetime stays with the caller.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection)
        Using ttTrace As New TraceObject
            Try
                'Variables
                Dim strSQL As String

                'Build the SQL string
                strSQL = _
                    "SELECT " & _
                    "[PosKitID], " & _
                    "[ProductCode], " & _
                    "[PosKitDescription], " & _
                    "[PosKitAltDescription], " & _
                    "[PosKitStartDate], " & _
                    "[PosKitEndDate], " & _
                    "[PosKitDateDependent], " & _
                    "[PosKitCost], " & _
                    "[PosKitAllowInterchange], " & _
                    "[PosKitIsActive], " & _
                    "[PosKitCreated], " & _
                    "[PosKitModified], " & _
                    "[PosKitForeColor], " & _
                    "[PosKitBackColor], " & _
                    "[PosKitSortOrder] " & _
                    "FROM [PosKit]"

                'Execute the SELECT statement
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    ' No Transaction is assigned to this command, so the caller's connection must
                    ' not have a pending local transaction; SqlCommand refuses to execute on such
                    ' a connection.
                    scCommand.CommandTimeout = 60
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        ' If the connection is closed, the adapter opens it for this Fill and
                        ' closes it again afterwards. If it is already open, it is left open, so a
                        ' caller can run several loads on one open connection.
                        sdaDataAdapter.Fill(dsDataSet, "PosKit")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                ttTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                ttTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Fill: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Unfiltered load with ORDER BY on the caller's connection. Because there is no WHERE, the
    ''' sort clause follows FROM directly.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection)
        Using ttTrace As New TraceObject
            Try
                'Variables
                Dim strSQL As String

                'Build the SQL string
                strSQL = _
                    "SELECT " & _
                    "[PosKitID], " & _
                    "[ProductCode], " & _
                    "[PosKitDescription], " & _
                    "[PosKitAltDescription], " & _
                    "[PosKitStartDate], " & _
                    "[PosKitEndDate], " & _
                    "[PosKitDateDependent], " & _
                    "[PosKitCost], " & _
                    "[PosKitAllowInterchange], " & _
                    "[PosKitIsActive], " & _
                    "[PosKitCreated], " & _
                    "[PosKitModified], " & _
                    "[PosKitForeColor], " & _
                    "[PosKitBackColor], " & _
                    "[PosKitSortOrder] " & _
                    "FROM [PosKit] " & _
                    "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Execute the SELECT statement
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        ' Connection state after this call is the same as before it, for the
                        ' reason given on the unsorted overload above.
                        sdaDataAdapter.Fill(dsDataSet, "PosKit")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                ttTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                ttTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Fill: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Equality-filtered load on the caller's connection. The WHERE building is identical to the
    ''' self-connecting overload, so the same name rules and '@' check apply.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using ttTrace As New TraceObject
            Try
                'Variables
                Dim strSQL As String
                Dim lstWhereClauses As New List(Of String)

                'Build the SQL string

                strSQL = _
                    "SELECT " & _
                    "[PosKitID], " & _
                    "[ProductCode], " & _
                    "[PosKitDescription], " & _
                    "[PosKitAltDescription], " & _
                    "[PosKitStartDate], " & _
                    "[PosKitEndDate], " & _
                    "[PosKitDateDependent], " & _
                    "[PosKitCost], " & _
                    "[PosKitAllowInterchange], " & _
                    "[PosKitIsActive], " & _
                    "[PosKitCreated], " & _
                    "[PosKitModified], " & _
                    "[PosKitForeColor], " & _
                    "[PosKitBackColor], " & _
                    "[PosKitSortOrder] " & _
                    "FROM [PosKit]"

                'Add WHERE clauses if required
                For Each objParam In aspParams
                    If Not objParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    End If
                    lstWhereClauses.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
                Next
                If lstWhereClauses.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstWhereClauses.ToArray, " AND ")
                End If

                'Execute the SELECT statement
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' After the call the parameters stay attached to this command's collection
                    ' even though the command is disposed, so build new SqlParameter objects for
                    ' any later call.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        ' Any existing "PosKit" table in the DataSet receives these rows alongside
                        ' what it already holds.
                        sdaDataAdapter.Fill(dsDataSet, "PosKit")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                ttTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                ttTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Fill: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Equality filter plus ORDER BY, on the caller's connection. The clause order is the same as
    ''' the self-connecting FillSort: SELECT, optional WHERE, then ORDER BY.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using ttTrace As New TraceObject
            Try
                'Variables
                Dim strSQL As String
                Dim lstWhereClauses As New List(Of String)

                'Build the SQL string

                strSQL = _
                    "SELECT " & _
                    "[PosKitID], " & _
                    "[ProductCode], " & _
                    "[PosKitDescription], " & _
                    "[PosKitAltDescription], " & _
                    "[PosKitStartDate], " & _
                    "[PosKitEndDate], " & _
                    "[PosKitDateDependent], " & _
                    "[PosKitCost], " & _
                    "[PosKitAllowInterchange], " & _
                    "[PosKitIsActive], " & _
                    "[PosKitCreated], " & _
                    "[PosKitModified], " & _
                    "[PosKitForeColor], " & _
                    "[PosKitBackColor], " & _
                    "[PosKitSortOrder] " & _
                    "FROM [PosKit]"

                'Add WHERE clauses if required
                For Each objParam In aspParams
                    If Not objParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    End If
                    lstWhereClauses.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
                Next
                ' With no parameters this yields "FROM [PosKit] ORDER BY ...", a sorted load of
                ' the whole table.
                If lstWhereClauses.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstWhereClauses.ToArray, " AND ")
                End If

                'Build the SORT
                strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Execute the SELECT statement
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The parameters bound here are exactly the ones named in the WHERE text, so
                    ' each placeholder has a value.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosKit")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                ttTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                ttTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Fill: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' LIKE search on the caller's connection. The operator for each parameter is chosen the same
    ''' way as in the self-connecting FillLike.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using ttTrace As New TraceObject
            Try
                'Variables
                Dim strSQL As String
                Dim lstWhereClauses As New List(Of String)

                'Build the SQL string

                strSQL = _
                    "SELECT " & _
                    "[PosKitID], " & _
                    "[ProductCode], " & _
                    "[PosKitDescription], " & _
                    "[PosKitAltDescription], " & _
                    "[PosKitStartDate], " & _
                    "[PosKitEndDate], " & _
                    "[PosKitDateDependent], " & _
                    "[PosKitCost], " & _
                    "[PosKitAllowInterchange], " & _
                    "[PosKitIsActive], " & _
                    "[PosKitCreated], " & _
                    "[PosKitModified], " & _
                    "[PosKitForeColor], " & _
                    "[PosKitBackColor], " & _
                    "[PosKitSortOrder] " & _
                    "FROM [PosKit]"

                'Add WHERE clauses if required
                For Each objParam In aspParams
                    If Not objParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    End If

                    ' Only an actual String value switches the clause to LIKE. A Char or a
                    ' SqlString value is a different type and still gets "=".
                    If TypeOf objParam.Value Is String Then
                        lstWhereClauses.Add("[" & objParam.ParameterName.Trim("@"c) & "] LIKE " & objParam.ParameterName)
                    Else
                        lstWhereClauses.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
                    End If
                Next
                If lstWhereClauses.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstWhereClauses.ToArray, " AND ")
                End If

                'Execute the SELECT statement
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' Value types chosen above are not changed here; the same objects supply the
                    ' values for both LIKE and "=" placeholders.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosKit")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                ttTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                ttTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Fill: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' LIKE search with ORDER BY on the caller's connection. It does not open or close that
    ''' connection.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using ttTrace As New TraceObject
            Try
                'Variables
                Dim strSQL As String
                Dim lstWhereClauses As New List(Of String)

                'Build the SQL string

                strSQL = _
                    "SELECT " & _
                    "[PosKitID], " & _
                    "[ProductCode], " & _
                    "[PosKitDescription], " & _
                    "[PosKitAltDescription], " & _
                    "[PosKitStartDate], " & _
                    "[PosKitEndDate], " & _
                    "[PosKitDateDependent], " & _
                    "[PosKitCost], " & _
                    "[PosKitAllowInterchange], " & _
                    "[PosKitIsActive], " & _
                    "[PosKitCreated], " & _
                    "[PosKitModified], " & _
                    "[PosKitForeColor], " & _
                    "[PosKitBackColor], " & _
                    "[PosKitSortOrder] " & _
                    "FROM [PosKit]"

                'Add WHERE clauses if required
                For Each objParam In aspParams
                    If Not objParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & objParam.ParameterName)
                    End If
                    ' Mixed parameters are allowed. For example, @PosKitDescription = "%gift%"
                    ' becomes a LIKE test while @PosKitIsActive = True stays an equality test, and
                    ' both must hold.
                    If TypeOf objParam.Value Is String Then
                        lstWhereClauses.Add("[" & objParam.ParameterName.Trim("@"c) & "] LIKE " & objParam.ParameterName)
                    Else
                        lstWhereClauses.Add("[" & objParam.ParameterName.Trim("@"c) & "] = " & objParam.ParameterName)
                    End If
                Next
                If lstWhereClauses.Count > 0 Then
                    strSQL = strSQL & " WHERE " & Join(lstWhereClauses.ToArray, " AND ")
                End If

                'Build the SORT
                strSQL = strSQL & " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Execute the SELECT statement
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosKit")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                ttTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                ttTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Fill: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, _
                           ByVal guidPosKitID As Guid)
        Using ttTrace As New TraceObject
            Try
                'Variables
                Dim strSQL As String

                'Build the SQL string
                strSQL = _
                    "SELECT " & _
                    "[PosKitID], " & _
                    "[ProductCode], " & _
                    "[PosKitDescription], " & _
                    "[PosKitAltDescription], " & _
                    "[PosKitStartDate], " & _
                    "[PosKitEndDate], " & _
                    "[PosKitDateDependent], " & _
                    "[PosKitCost], " & _
                    "[PosKitAllowInterchange], " & _
                    "[PosKitIsActive], " & _
                    "[PosKitCreated], " & _
                    "[PosKitModified], " & _
                    "[PosKitForeColor], " & _
                    "[PosKitBackColor], " & _
                    "[PosKitSortOrder] " & _
                    "FROM [PosKit] " & _
                    "WHERE [PosKitID] = @PosKitID"

                'Execute the SELECT statement
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The parameter is created on this command, so it is discarded with the
                    ' command and the caller has nothing to reuse.
                    scCommand.Parameters.AddWithValue("@PosKitID", guidPosKitID)
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosKit")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                ttTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                ttTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosKit.Fill: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Single-ID load with ORDER BY on the caller's connection. An empty strOrderBy falls back to
    ''' (SELECT NULL) as in the other sorted overloads.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, _
                           ByVal scConnection As SqlConnection, _
                           ByVal guidPosKitID As Guid)
        Using ttTrace As New TraceObject
            Try
                'Variables
                Dim strSQL As String

                'Build the SQL string
                strSQL = _
                    "SELECT " & _
                    "[PosKitID], " & _
                    "[ProductCode], " & _
                    "[PosKitDescription], " & _
                    "[PosKitAltDescription], " & _
                    "[PosKitStartDate], " & _
                    "[PosKitEndDate], " & _
                    "[PosKitDateDependent], " & _
                    "[PosKitCost], " & _
                    "[PosKitAllowInterchange], " & _
                    "[PosKitIsActive], " & _
                    "[PosKitCreated], " & _
                    "[PosKitModified], " & _
                    "[PosKitForeColor], " & _
                    "[PosKitBackColor], " & _
                    "[PosKitSortOrder] " & _
                    "FROM [PosKit] " & _
                    "WHERE [PosKitID] = @PosKitID " & _
                    "ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                'Execute the SELECT statement
                Using scCommand As New SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' Only the ID is parameterised; the sort list is already in the SQL text.
                    scCommand.Parameters.AddWithValue("@PosKitID", guidPosKitID)
                    Using sdaDataAdapter As New SqlDataAdapter(scCommand)
                        sdaDataAdapter.Fill(dsDataSet, "PosKit")
                    End Using
                End Using

            Catch ex As Threading.ThreadAbortException
                ttTrace.Exception(ex)
                Throw
            Catch ex As System.Exception
                ttTrace.Exception(ex)
                ' The wrapped message text is the same in every overload, so use the
                ' InnerException and its stack trace to see which overload and which query failed.
                Throw New ApplicationException("clsDbPosKit.Fill: Error retrieving data from table ""PosKit"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class

' Read-only query helpers for the PosTillCounts table, each building a SELECT over the same six
' columns and loading the result through a SqlDataAdapter into a typed table, a typed data set, or
' only the first row. Filtered variants turn each SqlParameter's name, minus its '@', into a
' column name and join the tests with AND; the Like variants use LIKE instead of = whenever the
' parameter's value is a String. Sort variants append an ORDER BY that is first checked against
' g_strOrderByListPattern, and fall back to (SELECT NULL) when no sort is given. Every method
' except GetRecordLike runs its command inside the caller's transaction. Every method hands
' failures to a trace object and rethrows them, wrapping all but a thread abort in an
' ApplicationException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosTillCounts
    ''' <summary>
    ''' Returns SQL DataSet object, filled with records from PosTillCounts table. Records are selected by WHERE clause
    ''' which is constructed from the parameters array.
    ''' If constant value is assigned to parameter, then "=" is used in where clause. In case a string is
    ''' assigned to the parameter Value, an "LIKE" is used to compare column value with the parameter.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosTillCounts
        ' The trace object spans the whole call, including the return, and its Exception method
        ' receives each failure before it is rethrown below.
        Using otTrace As New modPerformance.TraceObject
            ' Assigned only once Fill is reached; any earlier failure leaves through a Throw, so
            ' the Return below never sees it unset.
            Dim dsDataSet As clsDsPosTillCounts

            Try
                ' Collects one test per parameter; with no parameters it stays empty and the query
                ' returns every row of the table.
                Dim astrWhereClause As New List(Of String)
                Dim strSQLCommand As String
                strSQLCommand = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts]"
                For Each spParam As SqlParameter In aspParams
                    ' The name must start with '@' because the same text serves both as the SQL
                    ' placeholder and, with the '@' removed, as the column name. This exception is
                    ' raised inside the Try, so the generic handler below wraps it again with the
                    ' method's error prefix.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' The choice depends on the runtime type of Value: a String gives a LIKE test,
                    ' and any other value gives an equality test.
                    If TypeOf spParam.Value Is String Then
                        ' Trim removes '@' from both ends, so a parameter "@Value" holding "1%"
                        ' yields "[Value] LIKE @Value", matched under the server's LIKE rules
                        ' where % and _ are wildcards.
                        astrWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        ' For example, "@DenominationID" holding 5 yields "[DenominationID] =
                        ' @DenominationID".
                        astrWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' Two parameters such as @fldSalesShiftID = 7 and @DenominationID = 3 append "
                ' WHERE [fldSalesShiftID] = @fldSalesShiftID AND [DenominationID] =
                ' @DenominationID" to the base SELECT.
                If astrWhereClause.Count > 0 Then strSQLCommand &= " WHERE " & Join(astrWhereClause.ToArray, " AND ")
                ' This overload takes no transaction. SqlClient refuses to execute a command that
                ' lacks the transaction while a local transaction is pending on its connection, so
                ' it only suits connections without one.
                Using cmCommand As New SqlCommand(strSQLCommand, scConnection)
                    ' CommandTimeout is in seconds. A query running longer fails with a timeout
                    ' error, which reaches the caller wrapped by the generic handler.
                    cmCommand.CommandTimeout = 60
                    ' The caller's own SqlParameter objects are added to the command, so their
                    ' names must match the placeholders built above exactly. Their values travel
                    ' as parameters rather than as SQL text.
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daDataAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        dsDataSet = New clsDsPosTillCounts
                        ' Fill loads the rows into the data set's table named PosTillCounts,
                        ' creating one if the set has none. Fill opens a closed connection and
                        ' closes it again afterwards, and leaves an already open one open.
                        daDataAdapter.Fill(dsDataSet, "PosTillCounts")
                    End Using
                End Using
            Catch eThreadAbort As System.Threading.ThreadAbortException
                ' A thread abort is rethrown unchanged after tracing, so it is not disguised as an
                ' ApplicationException.
                otTrace.Exception(eThreadAbort)
                Throw
            Catch ex As Exception
                otTrace.Exception(ex)
                ' Every other failure, whether a SQL error, a timeout or the '@' check above, is
                ' wrapped with the table name and the original message. The original exception
                ' stays reachable as InnerException.
                Throw New ApplicationException("clsDbPosTillCounts.GetRecord: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
            Return dsDataSet
        End Using
    End Function

    ''' <summary>
    ''' Returns first DataRow from PosTillCounts table, selected by sql command string:
    ''' SELECT [PosTillCounts].* FROM PosTillCounts
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDrPosTillCounts
        Using otTrace As New modPerformance.TraceObject
            ' Starts as Nothing so an empty result returns Nothing rather than failing; callers
            ' must check for it.
            Dim dr As clsDrPosTillCounts = Nothing
            Try
                ' With no WHERE and no ORDER BY, the row returned below is whichever the server
                ' sends first, and SQL does not promise any particular one.
                Dim strSqlCommand As String = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts]"
                ' Passing stTransaction makes the read run inside the caller's transaction, so it
                ' sees that transaction's own uncommitted changes. The transaction must belong to
                ' scConnection.
                Using cmCommand As New SqlCommand(strSqlCommand, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    Using daDataAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        Using dt As New clsDtPosTillCounts
                            ' The whole table is loaded into the typed table even though only one
                            ' row is kept.
                            daDataAdapter.Fill(dt)
                            ' Only Rows(0) is taken, and any further rows are dropped.
                            If dt.Rows.Count > 0 Then dr = dt.Rows(0)
                        End Using
                    End Using
                End Using
            Catch eThreadAbort As System.Threading.ThreadAbortException
                otTrace.Exception(eThreadAbort)
                Throw
            Catch ex As Exception
                otTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetDataRow: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
            Return dr
        End Using
    End Function

    ''' <summary>
    ''' Returns first DataRow from PosTillCounts table, selected by sql command string:
    ''' SELECT [PosTillCounts].* FROM PosTillCounts WHERE Params
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosTillCounts
        Using otTrace As New modPerformance.TraceObject
            ' Stays Nothing when no row satisfies the filters.
            Dim dr As clsDrPosTillCounts = Nothing
            Try
                Dim astrWhereClause As New List(Of String)
                Dim strSQLCommand As String
                strSQLCommand = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts]"
                For Each spParam As SqlParameter In aspParams
                    ' The same '@' rule as in GetRecordLike applies, because the name doubles as
                    ' placeholder and column.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Unlike GetDataRowLike, every parameter gets =, so a String value is matched
                    ' exactly rather than as a pattern.
                    astrWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                If astrWhereClause.Count > 0 Then strSQLCommand &= " WHERE " & Join(astrWhereClause.ToArray, " AND ")
                Using cmCommand As New SqlCommand(strSQLCommand, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    ' The values are bound here; a parameter whose name does not match a built
                    ' placeholder would make the server reject the statement.
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daDataAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        Using dt As New clsDtPosTillCounts
                            daDataAdapter.Fill(dt)
                            ' When several rows pass the equality tests, the first one returned is
                            ' kept and the rest ignored; no match leaves dr as Nothing.
                            If dt.Rows.Count > 0 Then dr = dt.Rows(0)
                        End Using
                    End Using
                End Using
            Catch eThreadAbort As System.Threading.ThreadAbortException
                otTrace.Exception(eThreadAbort)
                Throw
            Catch ex As Exception
                otTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetDataRow: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
            Return dr
        End Using
    End Function

    ''' <summary>
    ''' Returns first DataRow from PosTillCounts table, selected by sql command string:
    ''' SELECT [PosTillCounts].* FROM PosTillCounts WHERE Params
    ''' If constant value is assigned to parameter, then "=" is used in where clause. In case a string is
    ''' assigned to the parameter Value, then LIKE is used to compare column value with the parameter.
    ''' </summary>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDrPosTillCounts
        Using otTrace As New modPerformance.TraceObject
            ' Remains Nothing if the pattern and equality tests match no row.
            Dim dr As clsDrPosTillCounts = Nothing
            Try
                Dim astrWhereClause As New List(Of String)
                Dim strSQLCommand As String
                strSQLCommand = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' This uses the same String-versus-other split as GetRecordLike, but the
                    ' command runs in the caller's transaction and only the first matching row is
                    ' returned.
                    If TypeOf spParam.Value Is String Then
                        astrWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrWhereClause.Count > 0 Then strSQLCommand &= " WHERE " & Join(astrWhereClause.ToArray, " AND ")
                Using cmCommand As New SqlCommand(strSQLCommand, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daDataAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        Using dt As New clsDtPosTillCounts
                            daDataAdapter.Fill(dt)
                            ' A pattern such as "1%" may match many rows, and with no ORDER BY it
                            ' is up to the server which of them comes first.
                            If dt.Rows.Count > 0 Then dr = dt.Rows(0)
                        End Using
                    End Using
                End Using
            Catch eThreadAbort As System.Threading.ThreadAbortException
                otTrace.Exception(eThreadAbort)
                Throw
            Catch ex As Exception
                otTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetDataRow: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
            Return dr
        End Using
    End Function


    ''' <summary>
    ''' Returns first DataRow from PosTillCounts table, selected by sql command string:
    ''' SELECT [PosTillCounts].* FROM PosTillCounts WHERE [PosTillCounts].[TillCountID] = @TillCountID
    ''' </summary>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
            ByVal intTillCountID As Integer) As clsDrPosTillCounts
        Using otTrace As New modPerformance.TraceObject
            Dim dr As clsDrPosTillCounts = Nothing
            Try
                ' Only this single fixed placeholder is used, so no name checking is needed, and
                ' the integer is passed as a parameter value instead of being concatenated into
                ' the SQL.
                Dim strSqlCommand As String = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts] WHERE [TillCountID] = @TillCountID"
                Using cmCommand As New SqlCommand(strSqlCommand, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    ' AddWithValue infers the parameter type from the Integer argument, giving an
                    ' int parameter.
                    cmCommand.Parameters.AddWithValue("@TillCountID", intTillCountID)
                    Using daDataAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        Using dt As New clsDtPosTillCounts
                            daDataAdapter.Fill(dt)
                            ' A TillCountID with no matching row leaves the table empty, and the
                            ' method returns Nothing instead of throwing.
                            If dt.Rows.Count > 0 Then dr = dt.Rows(0)
                        End Using
                    End Using
                End Using
            Catch eThreadAbort As System.Threading.ThreadAbortException
                otTrace.Exception(eThreadAbort)
                Throw
            Catch ex As Exception
                otTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetDataRow: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
            Return dr
        End Using
    End Function

    ''' <summary>
    ''' Returns one or more DataRow in DataTable from PosTillCounts table, selected by sql command string:
    ''' SELECT [PosTillCounts].* FROM PosTillCounts
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtPosTillCounts
        Using otTrace As New modPerformance.TraceObject
            Dim dt As clsDtPosTillCounts
            Try
                ' This is the same unfiltered query as the parameterless GetDataRow, but every row
                ' is returned.
                Dim strSqlCommand As String = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts]"
                Using cmCommand As New SqlCommand(strSqlCommand, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    Using daDataAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        ' An empty PosTillCounts table gives an empty typed table, not Nothing.
                        dt = New clsDtPosTillCounts
                        daDataAdapter.Fill(dt)
                    End Using
                End Using
            Catch eThreadAbort As System.Threading.ThreadAbortException
                otTrace.Exception(eThreadAbort)
                Throw
            Catch ex As Exception
                otTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetDataTable: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
            ' The returned table belongs to the caller and is not disposed here, unlike the
            ' temporary tables in the GetDataRow overloads.
            Return dt
        End Using
    End Function

    ''' <summary>
    ''' Returns one or more DataRow filled in DataTable from PosTillCounts table, selected by sql command string:
    ''' SELECT [PosTillCounts].* FROM PosTillCounts ORDER BY strOrderBy
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDtPosTillCounts
        Using otTrace As New modPerformance.TraceObject
            Dim dt As clsDtPosTillCounts
            Try
                ' The sort text is concatenated into the SQL, so it must first match
                ' g_strOrderByListPattern. Nothing skips the check, which also keeps Nothing away
                ' from Regex.IsMatch. An empty string is still tested, and reaches the fallback
                ' below only if the pattern accepts it.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                ' ORDER BY needs an expression, so (SELECT NULL) keeps the statement valid when no
                ' sort is given while leaving the row order unspecified; any accepted sort text is
                ' used exactly as written.
                Dim strSqlCommand As String = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cmCommand As New SqlCommand(strSqlCommand, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    Using daDataAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        dt = New clsDtPosTillCounts
                        ' All rows are loaded in the requested order, which the typed table keeps
                        ' as it was received.
                        daDataAdapter.Fill(dt)
                    End Using
                End Using
            Catch eThreadAbort As System.Threading.ThreadAbortException
                otTrace.Exception(eThreadAbort)
                Throw
            Catch ex As Exception
                otTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetDataTable: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
            Return dt
        End Using
    End Function

    ''' <summary>
    ''' Returns one or more DataRow filled in DataTable from PosTillCounts table, selected by sql command string:
    ''' SELECT [PosTillCounts].* FROM PosTillCounts WHERE Params
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
            ByVal ParamArray aspParams() As SqlParameter) As clsDtPosTillCounts
        Using otTrace As New modPerformance.TraceObject
            Dim dt As clsDtPosTillCounts
            Try
                Dim astrWhereClause As New List(Of String)
                Dim strSQLCommand As String
                strSQLCommand = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Every parameter becomes an equality test here, whatever the type of its
                    ' value.
                    astrWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' No parameters means no WHERE, so this call then returns the same rows as the
                ' overload without parameters.
                If astrWhereClause.Count > 0 Then strSQLCommand &= " WHERE " & Join(astrWhereClause.ToArray, " AND ")
                Using cmCommand As New SqlCommand(strSQLCommand, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    ' The caller's parameters are attached to this command so the placeholders in
                    ' the WHERE text receive their values.
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daDataAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        dt = New clsDtPosTillCounts
                        daDataAdapter.Fill(dt)
                    End Using
                End Using
            Catch eThreadAbort As System.Threading.ThreadAbortException
                otTrace.Exception(eThreadAbort)
                Throw
            Catch ex As Exception
                otTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetDataTable: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
            Return dt
        End Using
    End Function

    ''' <summary>
    ''' Returns one or more DataRow filled in DataTable from PosTillCounts table, selected by sql command string:
    ''' SELECT [PosTillCounts].* FROM PosTillCounts WHERE Params ORDER BY strOrderBy.
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosTillCounts
        Using otTrace As New modPerformance.TraceObject
            Dim dt As clsDtPosTillCounts
            Try
                Dim astrWhereClause As New List(Of String)
                Dim strSQLCommand As String
                strSQLCommand = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    astrWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                Next
                ' The WHERE text and the sort check both run before any command is created, so a
                ' rejected sort expression means no query is sent.
                If astrWhereClause.Count > 0 Then strSQLCommand &= " WHERE " & Join(astrWhereClause.ToArray, " AND ")
                ' This is the same check as in the unfiltered sort overload; a failure here is
                ' wrapped by the generic handler like any other error.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                ' ORDER BY must follow WHERE in the statement, so it is appended last, e.g. "...
                ' WHERE [fldSalesShiftID] = @fldSalesShiftID ORDER BY [DenominationID]".
                strSQLCommand &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cmCommand As New SqlCommand(strSQLCommand, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daDataAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        dt = New clsDtPosTillCounts
                        daDataAdapter.Fill(dt)
                    End Using
                End Using
            Catch eThreadAbort As System.Threading.ThreadAbortException
                otTrace.Exception(eThreadAbort)
                Throw
            Catch ex As Exception
                otTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetDataTable: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
            Return dt
        End Using
    End Function

    ''' <summary>
    ''' Returns one or more DataRow filled in DataTable from PosTillCounts table, selected by sql command string:
    ''' SELECT [PosTillCounts].* FROM PosTillCounts WHERE Params
    ''' If constant value is assigned to parameter, then "=" is used in where clause. In case a string is
    ''' assigned to the parameter Value, then LIKE is used to compare column value with the parameter.
    ''' </summary>
    Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosTillCounts
        Using otTrace As New modPerformance.TraceObject
            Dim dt As clsDtPosTillCounts
            Try
                Dim astrWhereClause As New List(Of String)
                Dim strSQLCommand As String
                strSQLCommand = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Mixed filters are allowed: "@Value" holding "5%" together with
                    ' "@DenominationID" holding 3 gives "[Value] LIKE @Value AND [DenominationID]
                    ' = @DenominationID".
                    If TypeOf spParam.Value Is String Then
                        astrWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrWhereClause.Count > 0 Then strSQLCommand &= " WHERE " & Join(astrWhereClause.ToArray, " AND ")
                Using cmCommand As New SqlCommand(strSQLCommand, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daDataAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        dt = New clsDtPosTillCounts
                        ' All matching rows are kept, in whatever order the server returns them,
                        ' since no ORDER BY is added.
                        daDataAdapter.Fill(dt)
                    End Using
                End Using
            Catch eThreadAbort As System.Threading.ThreadAbortException
                otTrace.Exception(eThreadAbort)
                Throw
            Catch ex As Exception
                otTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetDataTable: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
            Return dt
        End Using
    End Function


    ''' <summary>
    ''' Returns one or more DataRow filled in DataTable from PosTillCounts table, selected by sql command string:
    ''' SELECT [PosTillCounts].* FROM PosTillCounts WHERE Params ORDER BY strOrderBy.
    ''' If constant value is assigned to parameter, then "=" is used in where clause. In case a string is
    ''' assigned to the parameter Value, then LIKE is used to compare column value with the parameter.
    ''' </summary>
    Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, _
            ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDtPosTillCounts
        Using otTrace As New modPerformance.TraceObject
            Dim dt As clsDtPosTillCounts
            Try
                Dim astrWhereClause As New List(Of String)
                Dim strSQLCommand As String
                strSQLCommand = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts]"
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' This makes the same LIKE-or-= choice as GetDataTableLike and combines it
                    ' with the checked ORDER BY below.
                    If TypeOf spParam.Value Is String Then
                        astrWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
                    Else
                        astrWhereClause.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
                    End If
                Next
                If astrWhereClause.Count > 0 Then strSQLCommand &= " WHERE " & Join(astrWhereClause.ToArray, " AND ")
                ' The sort check runs after the WHERE text is built but before the command exists,
                ' so an invalid sort never reaches the server.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                ' With a pattern filter and no sort given, this appends ORDER BY (SELECT NULL),
                ' and the order stays whatever the server chooses.
                strSQLCommand &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cmCommand As New SqlCommand(strSQLCommand, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddRange(aspParams)
                    Using daDataAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        dt = New clsDtPosTillCounts
                        daDataAdapter.Fill(dt)
                    End Using
                End Using
            Catch eThreadAbort As System.Threading.ThreadAbortException
                otTrace.Exception(eThreadAbort)
                Throw
            Catch ex As Exception
                otTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetDataTable: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
            Return dt
        End Using
    End Function

    ''' <summary>
    ''' Returns one or more DataRow filled in DataTable from PosTillCounts table, selected by sql command string:
    ''' SELECT [PosTillCounts].* FROM PosTillCounts WHERE [TillCountID] = @TillCountID
    ''' </summary>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, _
            ByVal intTillCountID As Integer) As clsDtPosTillCounts
        Using otTrace As New modPerformance.TraceObject
            Dim dt As clsDtPosTillCounts
            Try
                ' Filtering on TillCountID returns a table of zero or more rows rather than a
                ' single row, leaving the caller to handle several rows or none.
                Dim strSqlCommand As String = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts] WHERE [TillCountID] = @TillCountID"
                Using cmCommand As New SqlCommand(strSqlCommand, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    ' The ID is bound as an int parameter, just as in the single-row GetDataRow
                    ' overload.
                    cmCommand.Parameters.AddWithValue("@TillCountID", intTillCountID)
                    Using daDataAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        dt = New clsDtPosTillCounts
                        daDataAdapter.Fill(dt)
                    End Using
                End Using
            Catch eThreadAbort As System.Threading.ThreadAbortException
                otTrace.Exception(eThreadAbort)
                Throw
            Catch ex As Exception
                otTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetDataTable: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
            Return dt
        End Using
    End Function

    ''' <summary>
    ''' Returns one or more DataRow filled in DataTable from PosTillCounts table, selected by sql command string:
    ''' SELECT [PosTillCounts].* FROM PosTillCounts WHERE [TillCountID] = @TillCountID ORDER BY strOrderBy
    ''' </summary>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection, _
        ByVal stTransaction As SqlTransaction, ByVal intTillCountID As Integer) As clsDtPosTillCounts
        Using otTrace As New modPerformance.TraceObject
            Dim dt As clsDtPosTillCounts
            Try
                ' The sort is checked before the SQL string is built, because the ORDER BY is
                ' joined to it in the same statement.
                If strOrderBy IsNot Nothing AndAlso Not Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                ' When strOrderBy is Nothing, the fixed TillCountID filter is followed by ORDER BY
                ' (SELECT NULL).
                Dim strSqlCommand As String = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts] WHERE [TillCountID] = @TillCountID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using cmCommand As New SqlCommand(strSqlCommand, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    cmCommand.Parameters.AddWithValue("@TillCountID", intTillCountID)
                    Using daDataAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        dt = New clsDtPosTillCounts
                        daDataAdapter.Fill(dt)
                    End Using
                End Using
            Catch eThreadAbort As System.Threading.ThreadAbortException
                otTrace.Exception(eThreadAbort)
                Throw
            Catch ex As Exception
                otTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetDataTable: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
            Return dt
        End Using
    End Function

    ''' <summary>
    '''  Returns DataSet filled with data getted from PosTillCounts table by sql command string:
    '''  SELECT [PosTillCounts].* FROM PosTillCounts
    ''' </summary>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction) As clsDsPosTillCounts
        Using otTrace As New modPerformance.TraceObject
            Dim dsDataSet As clsDsPosTillCounts
            Try
                ' This is the same unfiltered query as GetDataTable, but the rows are loaded into
                ' a typed data set instead of a bare table.
                Dim strSqlCommand As String = "SELECT [TillCountID], [fldSalesShiftID], [DenominationID], [Count], [Value], [TotalValue] FROM [PosTillCounts]"
                Using cmCommand As New SqlCommand(strSqlCommand, scConnection, stTransaction)
                    cmCommand.CommandTimeout = 60
                    Using daDataAdapter As New SqlClient.SqlDataAdapter(cmCommand)
                        dsDataSet = New clsDsPosTillCounts
                        ' The name "PosTillCounts" tells Fill which table in the data set receives
                        ' the rows, the same target that GetRecordLike fills.
                        daDataAdapter.Fill(dsDataSet, "PosTillCounts")
                    End Using
                End Using
            Catch eThreadAbort As System.Threading.ThreadAbortException
                otTrace.Exception(eThreadAbort)
                Throw
            Catch ex As Exception
                otTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosTillCounts.GetDataSet: Error retrieving data from table ""PosTillCounts"": " & ex.Message, ex)
            End Try
            ' The data set is handed to the caller undisposed. A failure never reaches this line,
            ' because every handler above rethrows.
            Return dsDataSet
        End Using
    End Function


End Class

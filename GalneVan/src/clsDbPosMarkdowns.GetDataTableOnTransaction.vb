' Reads rows from the PosMarkdowns table, always selecting the same five columns, and returns them
' as a typed data set, a typed data table or a single typed row. Each method builds its SELECT
' text, may add a WHERE clause derived from the caller's SqlParameter names (equality, or LIKE for
' string values in the Like variants) and, in the Sort variants, a validated ORDER BY. It then
' fills the result through a SqlDataAdapter with a 60-second timeout. The two GetRecord methods
' run outside any transaction and the rest join the caller's transaction; the methods share no
' state.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Partial Public NotInheritable Class clsDbPosMarkdowns

#Region "Public Functions"

    ''' <summary>
    ''' Retrieves records from the database.
    ''' </summary>
    ''' <param name="scConnection">A valid connection to the database.</param>
    ''' <param name="aspParams">An array of parameters passed to the SQL command.</param>
    ''' <returns>A strongly typed clsDsPosMarkdowns filled with the result of the SQL statement.</returns>
    ''' <remarks>This method should be used when one or more clauses (WHERE, HAVING) are
    ''' used in the SQL statement.</remarks>
    Friend Shared Function GetRecord(
    ByVal scConnection As SqlConnection,
    ByVal ParamArray aspParams As SqlParameter()) As clsDsPosMarkdowns

        ' The trace object lives for the whole call. Both Catch blocks hand it the exception
        ' before it leaves the method, and it is disposed on every exit path.
        Using trTrace As New TraceObject

            Try
                ' The SQL text is assembled in this one string; nothing is sent to the server
                ' until the adapter fills the data set.
                Dim sSQL As String = Nothing
                Dim dsDataSet As clsDsPosMarkdowns
                Dim aryWhere As New List(Of String)
                Dim spParameter As SqlParameter

                ' The column list is fixed and repeated in every query below, so a change to the
                ' PosMarkdowns table or to the typed classes must be mirrored in each of them.
                sSQL = "SELECT [POSMarkdownID]," &
                    " [POSMarkdownName]," &
                    " [POSMarkdownType]," &
                    " [POSMarkdownAmount]," &
                    " [POSMarkdownEnabled]" &
                    " FROM [PosMarkdowns]"

                ' Each parameter name doubles as a column name: "@POSMarkdownType" becomes the
                ' condition "[POSMarkdownType] = @POSMarkdownType". With no parameters the loop
                ' adds nothing, no WHERE is written, and the whole table is returned.
                For Each spParameter In aspParams
                    ' Names without the leading '@' are rejected before any SQL is built. The
                    ' exception is raised inside the Try, so the generic Catch below wraps it and
                    ' callers see this text inside a longer ApplicationException message.
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(
                            "Parameter name missing leading '@'. Parameter: " &
                            spParameter.ParameterName)
                    End If
                    ' Trim('@'c) strips '@' from both ends of the name, and the brackets quote the
                    ' column. Only the name enters the SQL text; the value is bound later through
                    ' the parameter itself.
                    aryWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                Next
                ' Conditions are joined with AND, so a row must satisfy every parameter. For
                ' @POSMarkdownType = 2 and @POSMarkdownEnabled = True the text ends in " WHERE
                ' [POSMarkdownType] = @POSMarkdownType AND [POSMarkdownEnabled] =
                ' @POSMarkdownEnabled".
                If aryWhere.Count > 0 Then
                    sSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
                End If

                ' No transaction is set on this command. SqlClient refuses to run a command on a
                ' connection with a pending local transaction unless the command carries it, so
                ' these two methods suit connections without one.
                Using scmCommand As New SqlCommand(sSQL, scConnection)
                    ' Sixty seconds, twice the SqlCommand default of 30; every query in this class
                    ' uses the same value.
                    scmCommand.CommandTimeout = 60

                    ' The caller's SqlParameter objects are added as they are, not copied. A
                    ' SqlParameter can belong to only one parameter collection at a time, so each
                    ' call needs its own instances.
                    scmCommand.Parameters.AddRange(aspParams)

                    ' Fill opens the connection when it is closed and closes it again afterwards;
                    ' a connection that is already open is left open.
                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        dsDataSet = New clsDsPosMarkdowns
                        ' Rows land in the data set's table named "PosMarkdowns". An empty result
                        ' still returns a data set, with that table holding no rows.
                        sdaAdapter.Fill(dsDataSet, "PosMarkdowns")
                    End Using
                End Using

                Return dsDataSet

            Catch exThreadAbort As Threading.ThreadAbortException
                ' Thread aborts are logged and rethrown unchanged instead of wrapped, so the abort
                ' keeps its own type and stack.
                trTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                trTrace.Exception(exError)
                ' All other failures, including the missing-'@' check above, become an
                ' ApplicationException carrying the table name, with the original kept as
                ' InnerException.
                Throw New ApplicationException(
                    "clsDbPosMarkdowns.GetRecord: Error retrieving data from table ""PosMarkdowns"": " & exError.Message,
                    exError)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Retrieves records from the database with the Like operator.
    ''' </summary>
    ''' <param name="scConnection">A valid connection to the database.</param>
    ''' <param name="aspParams">An array of parameters passsed to the SQL command.</param>
    ''' <returns>A strongly typed clsDsPosMarkdowns filled with the result of the SQL statement.</returns>
    ''' <remarks>This method should be used when one or more clauses (WHERE, HAVING) are
    ''' used in the SQL statement. For best performance supply only the beginning of the
    ''' string.  The normal
    ''' comparison operator will be used for any non-string parameter.</remarks>
    Friend Shared Function GetRecordLike(
    ByVal scConnection As SqlConnection,
    ByVal ParamArray aspParams As SqlParameter()) As clsDsPosMarkdowns

        ' Same flow as GetRecord; the only difference is the LIKE branch in the loop.
        Using trTrace As New TraceObject

            Try
                Dim sSQL As String = Nothing
                Dim dsDataSet As clsDsPosMarkdowns
                Dim aryWhere As New List(Of String)
                Dim spParameter As SqlParameter

                sSQL = "SELECT [POSMarkdownID]," &
                    " [POSMarkdownName]," &
                    " [POSMarkdownType]," &
                    " [POSMarkdownAmount]," &
                    " [POSMarkdownEnabled]" &
                    " FROM [PosMarkdowns]"

                ' Parameters are checked and mapped in the order given, which is also the order of
                ' the AND conditions.
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(
                            "Parameter name missing leading '@'. Parameter: " &
                            spParameter.ParameterName)
                    End If
                    ' Only values whose runtime type is String get LIKE. Nothing, DBNull, numbers,
                    ' dates and Booleans fall to the equality branch, and the parameter's declared
                    ' SqlDbType plays no part.
                    If TypeOf spParameter.Value Is String Then
                        ' No wildcards are added here; the caller puts them in the value. "Staff%"
                        ' matches every name that starts with Staff, while "Staff" without '%'
                        ' matches only the whole string, though '_' and '[' still act as pattern
                        ' characters.
                        aryWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                    Else
                        aryWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                    End If
                Next
                If aryWhere.Count > 0 Then
                    sSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
                End If

                Using scmCommand As New SqlCommand(sSQL, scConnection)
                    scmCommand.CommandTimeout = 60

                    ' Parameters are bound by name, so their order in the collection does not need
                    ' to match the conditions.
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        dsDataSet = New clsDsPosMarkdowns
                        ' As in GetRecord, the result goes into the data set's "PosMarkdowns"
                        ' table, empty when nothing matches.
                        sdaAdapter.Fill(dsDataSet, "PosMarkdowns")
                    End Using
                End Using

                Return dsDataSet

            Catch exThreadAbort As Threading.ThreadAbortException
                trTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                trTrace.Exception(exError)
                Throw New ApplicationException(
                    "clsDbPosMarkdowns.GetRecord: Error retrieving data from table ""PosMarkdowns"": " & exError.Message,
                    exError)
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Fetches a data row.
    ''' </summary>
    ''' <param name="scConnection">A valid connection to the database.</param>
    ''' <param name="stTransaction">A valid transaction in which the row will be retrieved.</param>
    ''' <returns>Returns the records in the clsDrPosMarkdowns form.</returns>
    Friend Shared Function GetDataRow(
    ByVal scConnection As SqlConnection,
    ByVal stTransaction As SqlTransaction) As clsDrPosMarkdowns

        Using trTrace As New TraceObject

            ' Stays Nothing unless the query returns at least one row, so callers must check for
            ' Nothing before using the result.
            Dim drTableRow As clsDrPosMarkdowns = Nothing

            Try
                Dim sSQL As String = Nothing

                ' No WHERE clause: the whole table is read only to return its first row.
                sSQL = "SELECT [POSMarkdownID]," &
                    " [POSMarkdownName]," &
                    " [POSMarkdownType]," &
                    " [POSMarkdownAmount]," &
                    " [POSMarkdownEnabled]" &
                    " FROM [PosMarkdowns]"

                ' The command joins the caller's transaction, which must belong to scConnection
                ' and still be active; the connection is therefore already open and Fill leaves it
                ' open.
                Using scmCommand As New SqlCommand(sSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)

                        Using dtDataTable As New clsDtPosMarkdowns
                            ' Filling a fresh typed table per call keeps no rows between calls.
                            sdaAdapter.Fill(dtDataTable)

                            ' Without ORDER BY, "first" is whichever row the server sends first,
                            ' so with several rows two calls need not return the same one.
                            If dtDataTable.Rows.Count > 0 Then
                                ' Rows(0) is typed as DataRow, so this assignment is a narrowing
                                ' conversion to clsDrPosMarkdowns checked at run time.
                                drTableRow = dtDataTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                trTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                trTrace.Exception(exError)
                Throw New ApplicationException(
                    "clsDbPosMarkdowns.GetDataRow: Error retrieving data from table ""PosMarkdowns"": " & exError.Message,
                    exError)
            End Try

            ' Reached only when no exception was raised; the value is either the first row or
            ' Nothing.
            Return drTableRow
        End Using

    End Function

    ''' <summary>
    ''' Fetches a data row.
    ''' </summary>
    ''' <param name="scConnection">A valid connection to the database.</param>
    ''' <param name="stTransaction">A valid transaction in which the row will be retrieved.</param>
    ''' <param name="aspParams">An array of parameters passed to the SQL command.</param>
    ''' <returns>Returns the records in the clsDrPosMarkdowns form.</returns>
    Friend Shared Function GetDataRow(
    ByVal scConnection As SqlConnection,
    ByVal stTransaction As SqlTransaction,
    ByVal ParamArray aspParams As SqlParameter()) As clsDrPosMarkdowns

        ' Same as the previous GetDataRow, with a WHERE clause built from the parameters in the
        ' same way as GetRecord.
        Using trTrace As New TraceObject

            Dim drTableRow As clsDrPosMarkdowns = Nothing

            Try
                Dim sSQL As String = Nothing
                Dim aryWhere As New List(Of String)
                Dim spParameter As SqlParameter

                sSQL = "SELECT [POSMarkdownID]," &
                    " [POSMarkdownName]," &
                    " [POSMarkdownType]," &
                    " [POSMarkdownAmount]," &
                    " [POSMarkdownEnabled]" &
                    " FROM [PosMarkdowns]"

                ' Each name must start with '@' and match a column; "@POSMarkdownName" filters on
                ' [POSMarkdownName] with '='.
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(
                            "Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If
                    aryWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                Next
                ' An empty parameter array leaves the query unfiltered, so this overload then
                ' behaves like the one without parameters.
                If aryWhere.Count > 0 Then
                    sSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
                End If

                Using scmCommand As New SqlCommand(sSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60

                    ' Parameters are bound to a command that runs inside stTransaction, so the
                    ' read sees that transaction's uncommitted changes.
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Using dtDataTable As New clsDtPosMarkdowns
                            sdaAdapter.Fill(dtDataTable)

                            ' Several rows can match when the parameters do not pin down a single
                            ' key; only the first returned is kept and the rest are dropped.
                            If dtDataTable.Rows.Count > 0 Then
                                drTableRow = dtDataTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                trTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                trTrace.Exception(exError)
                Throw New ApplicationException(
                    "clsDbPosMarkdowns.GetDataRow: Error retrieving data from table ""PosMarkdowns"": " & exError.Message,
                    exError)
            End Try

            ' Nothing when no row matched the conditions.
            Return drTableRow
        End Using

    End Function

    ''' <summary>
    ''' Fetches a data row.
    ''' </summary>
    ''' <param name="scConnection">A valid connection to the database.</param>
    ''' <param name="stTransaction">A valid transaction in which the row will be retrieved.</param>
    ''' <param name="aspParams">An array of parameters passed to the SQL command.</param>
    ''' <returns>Returns the records in the clsDrPosMarkdowns form.</returns>
    ''' <remarks>The Like operator is used instead of the =operator.  For best performance supply only the beginning of the string.</remarks>
    Friend Shared Function GetDataRowLike(
    ByVal scConnection As SqlConnection,
    ByVal stTransaction As SqlTransaction,
    ByVal ParamArray aspParams As SqlParameter()) As clsDrPosMarkdowns

        Using trTrace As New TraceObject

            Dim drTableRow As clsDrPosMarkdowns = Nothing

            Try
                Dim sSQL As String = Nothing
                Dim aryWhere As New List(Of String)
                Dim spParameter As SqlParameter

                sSQL = "SELECT [POSMarkdownID]," &
                    " [POSMarkdownName]," &
                    " [POSMarkdownType]," &
                    " [POSMarkdownAmount]," &
                    " [POSMarkdownEnabled]" &
                    " FROM [PosMarkdowns]"

                ' Same mapping as GetDataRow, except that string values are compared with LIKE.
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(
                            "Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If
                    ' A numeric value such as @POSMarkdownID = 7 still compares with '=', so only
                    ' strings become patterns; for @POSMarkdownName = "Emp%" the condition reads
                    ' "[POSMarkdownName] LIKE @POSMarkdownName".
                    If TypeOf spParameter.Value Is String Then
                        aryWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                    Else
                        aryWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                    End If
                Next
                If aryWhere.Count > 0 Then
                    sSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
                End If

                Using scmCommand As New SqlCommand(sSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60

                    ' The values are sent unchanged, so any '%' or '_' they contain acts as a
                    ' wildcard.
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Using dtDataTable As New clsDtPosMarkdowns
                            sdaAdapter.Fill(dtDataTable)

                            ' When the pattern matches several rows only one is returned, and with
                            ' no ORDER BY which one is not fixed.
                            If dtDataTable.Rows.Count > 0 Then
                                drTableRow = dtDataTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                trTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                trTrace.Exception(exError)
                Throw New ApplicationException(
                    "clsDbPosMarkdowns.GetDataRow: Error retrieving data from table ""PosMarkdowns"": " & exError.Message,
                    exError)
            End Try

            ' Nothing when the pattern matched no row.
            Return drTableRow
        End Using

    End Function


    ''' <summary>
    ''' Fetches a data row.
    ''' </summary>
    ''' <param name="scConnection">A valid connection to the database.</param>
    ''' <param name="stTransaction">A valid transaction in which the row will be retrieved.</param>
    Friend Shared Function GetDataRow(
    ByVal scConnection As SqlConnection,
    ByVal stTransaction As SqlTransaction,
    ByVal intPOSMarkdownID As Integer) As clsDrPosMarkdowns

        Using trTrace As New TraceObject

            Dim drTableRow As clsDrPosMarkdowns = Nothing

            Try
                Dim sSQL As String = Nothing

                ' The key column is written into the SQL text, so exactly one parameter is ever
                ' bound and no name check is needed.
                sSQL = "SELECT [POSMarkdownID]," &
                    " [POSMarkdownName]," &
                    " [POSMarkdownType]," &
                    " [POSMarkdownAmount]," &
                    " [POSMarkdownEnabled]" &
                    " FROM [PosMarkdowns]" &
                    " WHERE [POSMarkdownID] = @POSMarkdownID"

                Using scmCommand As New SqlCommand(sSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' AddWithValue infers SqlDbType.Int from the Integer argument.
                    scmCommand.Parameters.AddWithValue("@POSMarkdownID", intPOSMarkdownID)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        Using dtDataTable As New clsDtPosMarkdowns
                            sdaAdapter.Fill(dtDataTable)

                            ' An ID that matches no row leaves the result Nothing instead of
                            ' raising an error.
                            If dtDataTable.Rows.Count > 0 Then
                                drTableRow = dtDataTable.Rows(0)
                            End If
                        End Using
                    End Using
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                trTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                trTrace.Exception(exError)
                Throw New ApplicationException(
                    "clsDbPosMarkdowns.GetDataRow: Error retrieving data from table ""PosMarkdowns"": " & exError.Message,
                    exError)
            End Try

            ' Either the row with the given ID or Nothing.
            Return drTableRow
        End Using

    End Function

    ''' <summary>
    ''' Fetches a data table.
    ''' </summary>
    ''' <param name="scConnection">A valid connection to the database.</param>
    ''' <param name="stTransaction">A valid transaction in which the rows will be retrieved.</param>
    ''' <returns>Returns the records in the clsDtPosMarkdowns form.</returns>
    Friend Shared Function GetDataTable(
    ByVal scConnection As SqlConnection,
    ByVal stTransaction As SqlTransaction) As clsDtPosMarkdowns

        Using trTrace As New TraceObject

            ' Assigned only inside the Try; every failure rethrows, so the Return below never sees
            ' it unassigned.
            Dim dtDataTable As clsDtPosMarkdowns

            Try
                Dim sSQL As String = Nothing

                ' Unfiltered and unsorted: every row of the table is read into memory in server
                ' order.
                sSQL = "SELECT [POSMarkdownID]," &
                    " [POSMarkdownName]," &
                    " [POSMarkdownType]," &
                    " [POSMarkdownAmount]," &
                    " [POSMarkdownEnabled]" &
                    " FROM [PosMarkdowns]"

                Using scmCommand As New SqlCommand(sSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        ' A new table per call, so the caller owns it and no rows carry over
                        ' between calls.
                        dtDataTable = New clsDtPosMarkdowns
                        ' An empty PosMarkdowns table yields an empty clsDtPosMarkdowns, not
                        ' Nothing.
                        sdaAdapter.Fill(dtDataTable)
                    End Using
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                trTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                trTrace.Exception(exError)
                Throw New ApplicationException(
                    "clsDbPosMarkdowns.GetDataTable: Error retrieving data from table ""PosMarkdowns"": " & exError.Message,
                    exError)
            End Try

            ' The table is returned whether or not it has rows.
            Return dtDataTable
        End Using

    End Function

    ''' <summary>
    ''' Fetches a sorted data table.
    ''' </summary>
    ''' <param name="strOrderBy">The ORDER BY clause, without the keywords.</param>
    ''' <param name="scConnection">A valid connection to the database.</param>
    ''' <param name="stTransaction">A valid transaction in which the rows will be retrieved.</param>
    ''' <returns>Returns the records in the clsDtPosMarkdowns form.</returns>
    Friend Shared Function GetDataTableSort(
    ByVal strOrderBy As String,
    ByVal scConnection As SqlConnection,
    ByVal stTransaction As SqlTransaction) As clsDtPosMarkdowns

        Using trTrace As New TraceObject

            Dim dtDataTable As clsDtPosMarkdowns

            Try
                Dim sSQL As String = Nothing

                ' Accepts one or more comma-separated sort keys, each a word-character identifier,
                ' optionally in brackets, optionally prefixed by one qualifier and a dot, and
                ' optionally followed by ASC or DESC in any case. "[POSMarkdownName] desc,
                ' POSMarkdownID" passes; an empty string, an expression with parentheses, or text
                ' containing ';' or quotes does not.
                If Not Regex.IsMatch(strOrderBy, "^\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?(\s*,\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then
                    ' Raised inside the Try, so the generic Catch wraps it and its text follows
                    ' the table error message. A Nothing strOrderBy makes Regex.IsMatch throw
                    ' ArgumentNullException, which is wrapped the same way.
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                ' The validated text is concatenated as is. Column names are not checked against
                ' the table, so an unknown name passes the pattern and fails only at the server.
                sSQL = "SELECT [POSMarkdownID]," &
                    " [POSMarkdownName]," &
                    " [POSMarkdownType]," &
                    " [POSMarkdownAmount]," &
                    " [POSMarkdownEnabled]" &
                    " FROM [PosMarkdowns]" &
                    " ORDER BY " & strOrderBy

                Using scmCommand As New SqlCommand(sSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        dtDataTable = New clsDtPosMarkdowns
                        ' Rows arrive in the requested order and keep it in the table's Rows
                        ' collection.
                        sdaAdapter.Fill(dtDataTable)
                    End Using
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                trTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                trTrace.Exception(exError)
                Throw New ApplicationException(
                    "clsDbPosMarkdowns.GetDataTable: Error retrieving data from table ""PosMarkdowns"": " & exError.Message,
                    exError)
            End Try

            ' Sorted rows, or an empty table when PosMarkdowns has none.
            Return dtDataTable
        End Using

    End Function

    ''' <summary>
    ''' Fetches a data table.
    ''' </summary>
    ''' <param name="scConnection">A valid connection to the database.</param>
    ''' <param name="stTransaction">A valid transaction in which the rows will be retrieved.</param>
    ''' <param name="aspParams">An array of parameters passed to the SQL command.</param>
    ''' <returns>Returns the records in the clsDtPosMarkdowns form.</returns>
    Friend Shared Function GetDataTable(
    ByVal scConnection As SqlConnection,
    ByVal stTransaction As SqlTransaction,
    ByVal ParamArray aspParams As SqlParameter()) As clsDtPosMarkdowns

        Using trTrace As New TraceObject

            Dim dtDataTable As clsDtPosMarkdowns

            Try
                Dim sSQL As String = Nothing
                Dim aryWhere As New List(Of String)
                Dim spParameter As SqlParameter

                sSQL = "SELECT [POSMarkdownID]," &
                    " [POSMarkdownName]," &
                    " [POSMarkdownType]," &
                    " [POSMarkdownAmount]," &
                    " [POSMarkdownEnabled]" &
                    " FROM [PosMarkdowns]"

                ' Every condition uses '=', so string values must match exactly; GetDataTableLike
                ' is the pattern-matching counterpart.
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(
                            "Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If
                    aryWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                Next
                ' No parameters means no WHERE and every row of the table.
                If aryWhere.Count > 0 Then
                    sSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
                End If

                Using scmCommand As New SqlCommand(sSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60

                    ' The same SqlParameter instances cannot be handed to another call afterwards,
                    ' because this command's collection now holds them.
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        dtDataTable = New clsDtPosMarkdowns
                        ' Each matching row is loaded; the table is empty when none matches.
                        sdaAdapter.Fill(dtDataTable)
                    End Using
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                trTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                trTrace.Exception(exError)
                Throw New ApplicationException(
                    "clsDbPosMarkdowns.GetDataTable: Error retrieving data from table ""PosMarkdowns"": " & exError.Message,
                    exError)
            End Try

            ' Never Nothing on success.
            Return dtDataTable
        End Using

    End Function

    ''' <summary>
    ''' Fetches a sorted data table.
    ''' </summary>
    ''' <param name="strOrderBy">The ORDER BY clause, without the keywords.</param>
    ''' <param name="scConnection">A valid connection to the database.</param>
    ''' <param name="stTransaction">A valid transaction in which the rows will be retrieved.</param>
    ''' <param name="aspParams">An array of parameters passed to the SQL command.</param>
    ''' <returns>Returns the records in the clsDtPosMarkdowns form.</returns>
    Friend Shared Function GetDataTableSort(
    ByVal strOrderBy As String,
    ByVal scConnection As SqlConnection,
    ByVal stTransaction As SqlTransaction,
    ByVal ParamArray aspParams As SqlParameter()) As clsDtPosMarkdowns

        Using trTrace As New TraceObject

            Dim dtDataTable As clsDtPosMarkdowns

            Try
                Dim sSQL As String = Nothing
                Dim aryWhere As New List(Of String)
                Dim spParameter As SqlParameter

                ' Validation comes first, so a bad sort order fails before any SQL or parameter is
                ' touched.
                If Not Regex.IsMatch(strOrderBy, "^\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?(\s*,\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                sSQL = "SELECT [POSMarkdownID]," &
                    " [POSMarkdownName]," &
                    " [POSMarkdownType]," &
                    " [POSMarkdownAmount]," &
                    " [POSMarkdownEnabled]" &
                    " FROM [PosMarkdowns]"

                ' Filter parameters are mapped exactly as in GetDataTable; only the ORDER BY is
                ' added afterwards.
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(
                            "Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If
                    aryWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                Next
                If aryWhere.Count > 0 Then
                    sSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
                End If
                ' ORDER BY has to follow the WHERE clause. For "POSMarkdownAmount DESC" and one
                ' parameter @POSMarkdownEnabled the text ends "WHERE [POSMarkdownEnabled] =
                ' @POSMarkdownEnabled ORDER BY POSMarkdownAmount DESC".
                sSQL &= " ORDER BY " & strOrderBy

                Using scmCommand As New SqlCommand(sSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60

                    ' Sort columns come from strOrderBy and are not parameters, so only the filter
                    ' values are bound here.
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        dtDataTable = New clsDtPosMarkdowns
                        sdaAdapter.Fill(dtDataTable)
                    End Using
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                trTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                trTrace.Exception(exError)
                Throw New ApplicationException(
                    "clsDbPosMarkdowns.GetDataTable: Error retrieving data from table ""PosMarkdowns"": " & exError.Message,
                    exError)
            End Try

            ' Filtered and sorted rows, possibly none.
            Return dtDataTable
        End Using

    End Function

    ''' <summary>
    ''' Fetches a data table with the Like operator.
    ''' </summary>
    ''' <param name="scConnection">A valid connection to the database.</param>
    ''' <param name="stTransaction">A valid transaction in which the rows will be retrieved.</param>
    ''' <param name="aspParams">An array of parameters passed to the SQL command.</param>
    ''' <returns>Returns the records in the clsDtPosMarkdowns form.</returns>
    ''' <remarks>The Like operator is used for string parameters.  For best performance supply only the beginning of the string.</remarks>
    Friend Shared Function GetDataTableLike(
    ByVal scConnection As SqlConnection,
    ByVal stTransaction As SqlTransaction,
    ByVal ParamArray aspParams As SqlParameter()) As clsDtPosMarkdowns

        Using trTrace As New TraceObject

            Dim dtDataTable As clsDtPosMarkdowns

            Try
                Dim sSQL As String = Nothing
                Dim aryWhere As New List(Of String)
                Dim spParameter As SqlParameter

                sSQL = "SELECT [POSMarkdownID]," &
                    " [POSMarkdownName]," &
                    " [POSMarkdownType]," &
                    " [POSMarkdownAmount]," &
                    " [POSMarkdownEnabled]" &
                    " FROM [PosMarkdowns]"

                ' Parameters are validated and mapped in the given order, each joined with AND.
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(
                            "Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If
                    ' String values become LIKE patterns and every other value, including DBNull,
                    ' compares with '='.
                    If TypeOf spParameter.Value Is String Then
                        ' For @POSMarkdownName = "%Sale%" this matches names containing Sale
                        ' anywhere; a value without wildcards matches only the whole string.
                        aryWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                    Else
                        aryWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                    End If
                Next
                If aryWhere.Count > 0 Then
                    sSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
                End If

                Using scmCommand As New SqlCommand(sSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60

                    ' Values are sent unchanged, so the caller's wildcards reach the server as
                    ' written.
                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        dtDataTable = New clsDtPosMarkdowns
                        ' All rows matching every condition are loaded, in server order.
                        sdaAdapter.Fill(dtDataTable)
                    End Using
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                trTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                trTrace.Exception(exError)
                Throw New ApplicationException(
                    "clsDbPosMarkdowns.GetDataTable: Error retrieving data from table ""PosMarkdowns"": " & exError.Message,
                    exError)
            End Try

            Return dtDataTable
        End Using

    End Function

    ''' <summary>
    ''' Fetches a sorted data table with the Like operator.
    ''' </summary>
    ''' <param name="strOrderBy">The ORDER BY clause, without the keywords.</param>
    ''' <param name="scConnection">A valid connection to the database.</param>
    ''' <param name="stTransaction">A valid transaction in which the rows will be retrieved.</param>
    ''' <param name="aspParams">An array of parameters passed to the SQL command.</param>
    ''' <returns>Returns the records in the clsDtPosMarkdowns form.</returns>
    ''' <remarks>The Like operator is used for string parameters.  For best performance supply only the beginning of the string.</remarks>
    Friend Shared Function GetDataTableLikeSort(
    ByVal strOrderBy As String,
    ByVal scConnection As SqlConnection,
    ByVal stTransaction As SqlTransaction,
    ByVal ParamArray aspParams As SqlParameter()) As clsDtPosMarkdowns

        Using trTrace As New TraceObject

            Dim dtDataTable As clsDtPosMarkdowns

            Try
                Dim sSQL As String = Nothing
                Dim aryWhere As New List(Of String)
                Dim spParameter As SqlParameter

                ' Checked before the WHERE is built, with the same pattern as GetDataTableSort.
                If Not Regex.IsMatch(strOrderBy, "^\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?(\s*,\s*(\[?\w+\]?\.)?\[?\w+\]?(\s+(ASC|DESC))?)*\s*$", RegexOptions.IgnoreCase) Then
                    Throw New ApplicationException("Invalid sort order: " & strOrderBy)
                End If

                sSQL = "SELECT [POSMarkdownID]," &
                    " [POSMarkdownName]," &
                    " [POSMarkdownType]," &
                    " [POSMarkdownAmount]," &
                    " [POSMarkdownEnabled]" &
                    " FROM [PosMarkdowns]"

                ' Mapping is the same as GetDataTableLike: LIKE for strings, '=' for everything
                ' else.
                For Each spParameter In aspParams
                    If Not spParameter.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException(
                            "Parameter name missing leading '@'. Parameter: " & spParameter.ParameterName)
                    End If
                    If TypeOf spParameter.Value Is String Then
                        aryWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] LIKE " & spParameter.ParameterName)
                    Else
                        aryWhere.Add("[" & spParameter.ParameterName.Trim("@"c) & "] = " & spParameter.ParameterName)
                    End If
                Next
                If aryWhere.Count > 0 Then
                    sSQL &= " WHERE " & Join(aryWhere.ToArray, " AND ")
                End If
                ' Appended after the optional WHERE, so the SQL stays valid whether or not any
                ' parameters were given.
                sSQL &= " ORDER BY " & strOrderBy

                Using scmCommand As New SqlCommand(sSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60

                    scmCommand.Parameters.AddRange(aspParams)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        dtDataTable = New clsDtPosMarkdowns
                        ' Rows matching every condition, in the order requested by strOrderBy.
                        sdaAdapter.Fill(dtDataTable)
                    End Using
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                trTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                trTrace.Exception(exError)
                Throw New ApplicationException(
                    "clsDbPosMarkdowns.GetDataTable: Error retrieving data from table ""PosMarkdowns"": " & exError.Message,
                    exError)
            End Try

            Return dtDataTable
        End Using

    End Function

    ''' <summary>
    ''' Fetches a data table.
    ''' </summary>
    ''' <param name="scConnection">A valid connection to the database.</param>
    ''' <param name="stTransaction">A valid transaction in which the rows will be retrieved.</param>
    ''' <param name="intPOSMarkdownID">The markdown to retrieve.</param>
    ''' <returns>Returns the records in the clsDtPosMarkdowns form.</returns>
    Friend Shared Function GetDataTable(
    ByVal scConnection As SqlConnection,
    ByVal stTransaction As SqlTransaction,
    ByVal intPOSMarkdownID As Integer) As clsDtPosMarkdowns

        Using trTrace As New TraceObject

            Dim dtDataTable As clsDtPosMarkdowns

            Try
                Dim sSQL As String = Nothing

                ' Same key filter as the GetDataRow overload that takes an ID, but every matching
                ' row is kept.
                sSQL = "SELECT [POSMarkdownID]," &
                    " [POSMarkdownName]," &
                    " [POSMarkdownType]," &
                    " [POSMarkdownAmount]," &
                    " [POSMarkdownEnabled]" &
                    " FROM [PosMarkdowns]" &
                    " WHERE [POSMarkdownID] = @POSMarkdownID"

                Using scmCommand As New SqlCommand(sSQL, scConnection, stTransaction)
                    scmCommand.CommandTimeout = 60
                    ' AddWithValue infers SqlDbType.Int from the Integer argument, matching the
                    ' parameter named in the SQL text.
                    scmCommand.Parameters.AddWithValue("@POSMarkdownID", intPOSMarkdownID)

                    Using sdaAdapter As New SqlDataAdapter(scmCommand)
                        dtDataTable = New clsDtPosMarkdowns
                        ' An ID with no row gives an empty table here, whereas GetDataRow for the
                        ' same ID returns Nothing.
                        sdaAdapter.Fill(dtDataTable)
                    End Using
                End Using

            Catch exThreadAbort As Threading.ThreadAbortException
                trTrace.Exception(exThreadAbort)
                Throw
            Catch exError As Exception
                trTrace.Exception(exError)
                Throw New ApplicationException(
                    "clsDbPosMarkdowns.GetDataTable: Error retrieving data from table ""PosMarkdowns"": " & exError.Message,
                    exError)
            End Try

            ' The filled table, with no rows when the ID is absent.
            Return dtDataTable
        End Using

    End Function

#End Region

End Class

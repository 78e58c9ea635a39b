' Reads rows of the PosKitItemExclude table from SQL Server into the typed clsDsPosKitItemExclude
' DataSet, a clsDtPosKitItemExclude table or a single clsDrPosKitItemExclude row. Each method
' builds one SELECT over the same six columns. The SELECT can be narrowed by an ID parameter or by
' caller-supplied SqlParameters whose names double as column names, and it can be ordered by a
' sort string that is first checked against a pattern. The DataSet-returning methods open and
' close their own connection from g_strConnectionString, while the DataRow and DataTable methods
' run on a connection the caller passes in and keeps. Every method reports failures to a
' TraceObject, rethrows thread aborts unchanged and wraps other errors in an ApplicationException
' that keeps the original as InnerException; this includes the method's own validation errors.
Imports System.Data.SqlClient


#Region "clsDbPosKitItemExclude Class"
Partial Public NotInheritable Class clsDbPosKitItemExclude

#Region "Table Functions"


#Region "GetDataSetLikeSort Function"
    ''' <summary>
    ''' Retrieves all records from the PosKitItemExclude table into a DataSet.
    ''' </summary>
    ''' <param name="strOrderBy">The Sort (ORDER BY) string to apply when returning the records.</param>
    ''' <param name="aspParams">A ParamArray of SqlParameters to use to filter the returned rows, with the ColumnName as the ParameterName and the filter value as the Value.
    ''' If the parameter value is a string, then a "LIKE" filter is applied;  otherwise, an "=" filter is applied.</param>
    ''' <returns>A <see cref="clsDsPosKitItemExclude">clsDsPosKitItemExclude</see> containing the records from the PosKitItemExclude table.</returns>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter) As clsDsPosKitItemExclude
        ' The TraceObject is created first and disposed last by this Using, so both Catch blocks
        ' below can still call it before it goes out of scope.
        Using TraceObject As New TraceObject()
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim listFilter As New List(Of String)
                ' Base query. The filter loop may append a WHERE clause and the sort step always
                ' appends an ORDER BY, so this text must end right after the table name.
                strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"

                ' Each caller parameter becomes one predicate, and its name without the '@' is
                ' used as the bracketed column name. For example, "@ProductCode" holding "AB%"
                ' yields "[ProductCode] LIKE @ProductCode", while "@PosKitItemID" holding a Guid
                ' yields "[PosKitItemID] = @PosKitItemID". An empty ParamArray adds no predicates,
                ' so all rows are returned. Passing Nothing as the array makes this loop throw,
                ' and the general Catch wraps that error.
                For Each spParam In aspParams
                    ' The name is reused as the SQL placeholder, so without the '@' the text would
                    ' not be a parameter reference. This exception is raised inside the Try, so
                    ' the caller receives it wrapped by the general Catch.
                    If Not (spParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' Only a String value switches to LIKE, so '%' and '_' in the value act as
                    ' wildcards. A Nothing or DBNull value is not a String and gets '='. An '='
                    ' comparison with NULL is never true under the default ANSI_NULLS setting, so
                    ' such a filter returns no rows.
                    If (TypeOf (spParam.Value) Is String) Then
                        ' Trim strips every leading and trailing '@', so "@@Code" gives the column
                        ' "Code" while the placeholder stays "@@Code".
                        listFilter.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        listFilter.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                ' The predicates are joined with AND, so every filter must hold. Two parameters
                ' give "WHERE [A] LIKE @A AND [B] = @B".
                If (listFilter.Count > 0) Then
                    strSQL &= " WHERE " & Join(listFilter.ToArray, " AND ")
                End If
                ' The sort text is concatenated straight into the SQL, so any non-null value must
                ' match g_strOrderByListPattern before the database is touched. Nothing skips the
                ' check.
                If strOrderBy IsNot Nothing AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                ' ORDER BY (SELECT NULL) keeps the clause present without imposing any particular
                ' order. A sort of "[ProductCode] DESC", if the pattern accepts it, gives "...
                ' ORDER BY [ProductCode] DESC".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' This method owns its connection. The Using disposes it even when Open or Fill
                ' throws, so the explicit Close below runs only on success.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                        ' Raises the limit from SqlCommand's default of 30 seconds to 60 seconds
                        ' for this query.
                        cmdToExecute.CommandTimeout = 60
                        ' The caller's SqlParameter objects are attached to this command as they
                        ' are, so their names must match the placeholders built above. An ADO.NET
                        ' parameter can belong to only one parameter collection, so callers should
                        ' pass new instances on each call.
                        cmdToExecute.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmdToExecute)
                            ' Assigning to the function name sets the return value. A failure
                            ' anywhere in the Try reaches the caller as an exception, never as a
                            ' partly filled result.
                            GetDataSetLikeSort = New clsDsPosKitItemExclude
                            ' Passing the name "PosKitItemExclude" makes Fill load the rows into
                            ' the table of that name inside clsDsPosKitItemExclude, rather than
                            ' into a default-named table.
                            daAdapter.Fill(GetDataSetLikeSort, "PosKitItemExclude")
                        End Using
                    End Using
                    ' Closes the connection on the success path; on an exception, the Using's
                    ' Dispose closes it instead.
                    scConnection.Close()
                End Using

            Catch exc As Threading.ThreadAbortException
                TraceObject.Exception(exc)
                Throw
            Catch exc As Exception
                TraceObject.Exception(exc)
                ' Wraps every other error with the table name and the original message, and keeps
                ' the original as InnerException so callers can still inspect it.
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataSet: Error retrieving data from table ""PosKitItemExclude"": " & exc.Message, exc)
            End Try
        End Using
    End Function

#End Region

#Region "GetDataSet Function"
    ''' <summary>
    ''' Retrieves a specific record from the PosKitItemExclude table into a DataSet.
    ''' </summary>
    ''' <param name="guidPosKitItemExcludeID">The PosKitItemExcludeID of the record to retrieve.</param>
    ''' <returns>A <see cref="clsDsPosKitItemExclude">clsDsPosKitItemExclude</see> containing the specified records from the PosKitItemExclude table.</returns>
    Friend Shared Function GetDataSet(ByVal guidPosKitItemExcludeID As System.Guid) As clsDsPosKitItemExclude
        Using TraceObject As New TraceObject()
            Try
                Dim strSQL As String
                ' The ID is passed as a parameter, not concatenated into the SQL, so this method
                ' needs no name or sort validation.
                strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude] WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID"

                ' Uses the same connection lifetime as GetDataSetLikeSort: the connection is
                ' opened from g_strConnectionString here and disposed by the Using whether or not
                ' Fill succeeds.
                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                        cmdToExecute.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the Guid argument, so the ID is
                        ' sent as a uniqueidentifier value.
                        cmdToExecute.Parameters.AddWithValue("@PosKitItemExcludeID", guidPosKitItemExcludeID)
                        Using daAdapter As New SqlDataAdapter(cmdToExecute)
                            GetDataSet = New clsDsPosKitItemExclude
                            ' If no row has this ID, Fill adds no rows, and the caller gets an
                            ' empty DataSet, not Nothing.
                            daAdapter.Fill(GetDataSet, "PosKitItemExclude")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exc As Threading.ThreadAbortException
                TraceObject.Exception(exc)
                Throw
            Catch exc As Exception
                TraceObject.Exception(exc)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataSet: Error retrieving data from table ""PosKitItemExclude"": " & exc.Message, exc)
            End Try
        End Using
    End Function

#End Region

#Region "GetDataSetSort Function"
    ''' <summary>
    ''' Retrieves a specific record from the PosKitItemExclude table into a DataSet.
    ''' </summary>
    ''' <param name="strOrderBy">The Sort (ORDER BY) string to apply when returning the records.</param>
    ''' <param name="guidPosKitItemExcludeID">The PosKitItemExcludeID of the record to retrieve.</param>
    ''' <returns>A <see cref="clsDsPosKitItemExclude">clsDsPosKitItemExclude</see> containing the specified records from the PosKitItemExclude table.</returns>
    Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, ByVal guidPosKitItemExcludeID As System.Guid) As clsDsPosKitItemExclude
        Using TraceObject As New TraceObject()
            Try
                Dim strSQL As String
                ' The sort is validated before the query string is built, so a rejected sort never
                ' reaches the server. The exception is wrapped by the general Catch like any other
                ' error.
                If strOrderBy IsNot Nothing AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                ' Combines the ID filter and the sort in one statement. With a null or empty sort,
                ' (SELECT NULL) is used, and the rows are the same as from GetDataSet.
                strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude] WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                        cmdToExecute.CommandTimeout = 60
                        ' The ID is the only parameter, so strOrderBy can refer to columns but
                        ' never to parameter placeholders.
                        cmdToExecute.Parameters.AddWithValue("@PosKitItemExcludeID", guidPosKitItemExcludeID)
                        Using daAdapter As New SqlDataAdapter(cmdToExecute)
                            GetDataSetSort = New clsDsPosKitItemExclude
                            ' An ID that matches nothing yields an empty DataSet; the sort only
                            ' matters if several rows share the ID.
                            daAdapter.Fill(GetDataSetSort, "PosKitItemExclude")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exc As Threading.ThreadAbortException
                TraceObject.Exception(exc)
                Throw
            Catch exc As Exception
                TraceObject.Exception(exc)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataSet: Error retrieving data from table ""PosKitItemExclude"": " & exc.Message, exc)
            End Try
        End Using
    End Function

#End Region

#Region "GetRecord Function"
    ''' <summary>
    ''' Retrieves a specific record from the PosKitItemExclude table into a DataSet.
    ''' </summary>
    ''' <param name="guidPosKitItemExcludeID">The PosKitItemExcludeID of the record to retrieve.</param>
    ''' <returns>A <see cref="clsDsPosKitItemExclude">clsDsPosKitItemExclude</see> containing the specified records from the PosKitItemExclude table.</returns>
    Friend Shared Function GetRecord(ByVal guidPosKitItemExcludeID As System.Guid) As clsDsPosKitItemExclude
        Using TraceObject As New TraceObject()
            Try
                Dim strSQL As String
                ' Same statement as GetDataSet; the two methods differ only in the method name
                ' that appears in the wrapped error message.
                strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude] WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                        cmdToExecute.CommandTimeout = 60
                        cmdToExecute.Parameters.AddWithValue("@PosKitItemExcludeID", guidPosKitItemExcludeID)
                        Using daAdapter As New SqlDataAdapter(cmdToExecute)
                            GetRecord = New clsDsPosKitItemExclude
                            ' The result is an empty clsDsPosKitItemExclude, not Nothing, when the
                            ' ID matches no row.
                            daAdapter.Fill(GetRecord, "PosKitItemExclude")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exc As Threading.ThreadAbortException
                TraceObject.Exception(exc)
                Throw
            Catch exc As Exception
                TraceObject.Exception(exc)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetRecord: Error retrieving data from table ""PosKitItemExclude"": " & exc.Message, exc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Retrieves a record or records from the PosKitItemExclude table into a DataSet.
    ''' </summary>
    ''' <param name="aspParams">A ParamArray of SqlParameters to use to filter the returned rows, with the ColumnName as the ParameterName and the filter value as the Value.
    ''' An "=" filter is applied.</param>
    ''' <returns>A <see cref="clsDsPosKitItemExclude">clsDsPosKitItemExclude</see> containing the specified records from the PosKitItemExclude table.</returns>
    Friend Shared Function GetRecord(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosKitItemExclude
        Using TraceObject As New TraceObject()
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim listFilter As New List(Of String)
                strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"

                ' Unlike GetRecordLike, this overload turns every parameter into an '=' predicate
                ' whatever its type, so a string value "AB%" matches only the literal text "AB%".
                For Each spParam In aspParams
                    If Not (spParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    listFilter.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                ' With no parameters the WHERE clause is left out and the whole table is returned.
                If (listFilter.Count > 0) Then
                    strSQL &= " WHERE " & Join(listFilter.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                        cmdToExecute.CommandTimeout = 60
                        ' The command reads the values from these objects, so each parameter's
                        ' name must match the placeholder built from it above.
                        cmdToExecute.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmdToExecute)
                            GetRecord = New clsDsPosKitItemExclude
                            ' Rows come back in whatever order the server returns, because this
                            ' overload adds no ORDER BY.
                            daAdapter.Fill(GetRecord, "PosKitItemExclude")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exc As Threading.ThreadAbortException
                TraceObject.Exception(exc)
                Throw
            Catch exc As Exception
                TraceObject.Exception(exc)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetRecord: Error retrieving data from table ""PosKitItemExclude"": " & exc.Message, exc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Retrieves a record or records from the PosKitItemExclude table into a DataSet.
    ''' </summary>
    ''' <param name="aspParams">A ParamArray of SqlParameters to use to filter the returned rows, with the ColumnName as the ParameterName and the filter value as the Value.
    ''' If the parameter value is a string, then a "LIKE" filter is applied;  otherwise, an "=" filter is applied.</param>
    ''' <returns>A <see cref="clsDsPosKitItemExclude">clsDsPosKitItemExclude</see> containing the specified records from the PosKitItemExclude table.</returns>
    Friend Shared Function GetRecordLike(ByVal ParamArray aspParams() As SqlParameter) As clsDsPosKitItemExclude
        Using TraceObject As New TraceObject()
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim listFilter As New List(Of String)
                strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"

                ' Uses the same filter rules as GetDataSetLikeSort but adds no ORDER BY, so row
                ' order is left to the server.
                For Each spParam In aspParams
                    If Not (spParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' For example, "@ProductCode" = "AB%" and "@PosKitItemExcludeIsActive" = True
                    ' give "WHERE [ProductCode] LIKE @ProductCode AND [PosKitItemExcludeIsActive]
                    ' = @PosKitItemExcludeIsActive".
                    If (TypeOf (spParam.Value) Is String) Then
                        listFilter.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        listFilter.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If (listFilter.Count > 0) Then
                    strSQL &= " WHERE " & Join(listFilter.ToArray, " AND ")
                End If

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                        cmdToExecute.CommandTimeout = 60
                        ' Same parameter rules as the other filter overloads: the names must keep
                        ' their '@' and match the placeholders above.
                        cmdToExecute.Parameters.AddRange(aspParams)
                        Using daAdapter As New SqlDataAdapter(cmdToExecute)
                            GetRecordLike = New clsDsPosKitItemExclude
                            ' Rows are loaded into the "PosKitItemExclude" table of the new
                            ' DataSet, and if nothing matches that table stays empty.
                            daAdapter.Fill(GetRecordLike, "PosKitItemExclude")
                        End Using
                    End Using
                    scConnection.Close()
                End Using

            Catch exc As Threading.ThreadAbortException
                TraceObject.Exception(exc)
                Throw
            Catch exc As Exception
                TraceObject.Exception(exc)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetRecord: Error retrieving data from table ""PosKitItemExclude"": " & exc.Message, exc)
            End Try
        End Using
    End Function

#End Region

#Region "GetDataRow Function"
    ''' <summary>
    ''' Retrieves the first record of the PosKitItemExclude table into a <see cref="clsDrPosKitItemExclude">clsDrPosKitItemExclude</see>.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection.</param>
    ''' <returns>A <b>clsDbPosKitItemExclude.clsDrPosKitItemExclude</b> containing the retrieved PosKitItemExclude record.</returns>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection) As clsDbPosKitItemExclude.clsDrPosKitItemExclude
        Using TraceObject As New TraceObject()
            ' Set before the Try, so an empty result returns Nothing. Callers must test for
            ' Nothing before reading any field.
            GetDataRow = Nothing
            Try
                Dim strSQL As String
                strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"

                ' Runs on the caller's connection and neither opens nor closes it; the caller
                ' decides when that connection is closed and disposed.
                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                    cmdToExecute.CommandTimeout = 60
                    Using daAdapter As New SqlDataAdapter(cmdToExecute)
                        ' The table is local and disposed here; only the first row is handed back.
                        Using dtPosKitItemExclude As New clsDtPosKitItemExclude()
                            ' There is no WHERE and no ORDER BY, so the whole table is loaded, and
                            ' which row counts as first depends on the order the server returns.
                            daAdapter.Fill(dtPosKitItemExclude)
                            If (dtPosKitItemExclude.Rows.Count > 0) Then
                                ' The cast relies on clsDtPosKitItemExclude creating its rows as
                                ' clsDrPosKitItemExclude; any other row type would make CType
                                ' throw, and that error is wrapped below.
                                GetDataRow = CType(dtPosKitItemExclude.Rows(0), clsDrPosKitItemExclude)
                            End If
                        End Using
                    End Using
                End Using

            Catch exc As Threading.ThreadAbortException
                TraceObject.Exception(exc)
                Throw
            Catch exc As Exception
                TraceObject.Exception(exc)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataRow: Error retrieving data from table ""PosKitItemExclude"": " & exc.Message, exc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Retrieves the first record of the PosKitItemExclude table into a <see cref="clsDrPosKitItemExclude">clsDrPosKitItemExclude</see>.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection.</param>
    ''' <returns>A <b>clsDbPosKitItemExclude.clsDrPosKitItemExclude</b> containing the retrieved PosKitItemExclude record.</returns>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbPosKitItemExclude.clsDrPosKitItemExclude
        Using TraceObject As New TraceObject()
            ' Defaults the result to Nothing so that a filter matching no rows returns Nothing,
            ' not an error.
            GetDataRow = Nothing
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim listFilter As New List(Of String)
                strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"

                ' Builds '=' predicates only, as GetRecord's parameter overload does. With no
                ' parameters, this overload behaves like GetDataRow(scConnection).
                For Each spParam In aspParams
                    If Not (spParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    listFilter.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If (listFilter.Count > 0) Then
                    strSQL &= " WHERE " & Join(listFilter.ToArray, " AND ")
                End If

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                    cmdToExecute.CommandTimeout = 60
                    ' The caller's parameters become bound to this command, so the same
                    ' SqlParameter instances should not be reused in another call.
                    cmdToExecute.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmdToExecute)
                        Using dtPosKitItemExclude As New clsDtPosKitItemExclude()
                            ' All matching rows are loaded, but only one is returned. For example,
                            ' if three rows share the filtered PosKitItemID, the row returned is
                            ' whichever comes first in server order.
                            daAdapter.Fill(dtPosKitItemExclude)
                            If (dtPosKitItemExclude.Rows.Count > 0) Then
                                GetDataRow = CType(dtPosKitItemExclude.Rows(0), clsDrPosKitItemExclude)
                            End If
                        End Using
                    End Using
                End Using

            Catch exc As Threading.ThreadAbortException
                TraceObject.Exception(exc)
                Throw
            Catch exc As Exception
                TraceObject.Exception(exc)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataRow: Error retrieving data from table ""PosKitItemExclude"": " & exc.Message, exc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Retrieves the first record of the PosKitItemExclude table into a <see cref="clsDrPosKitItemExclude">clsDrPosKitItemExclude</see>.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection.</param>
    ''' <returns>A <b>clsDbPosKitItemExclude.clsDrPosKitItemExclude</b> containing the retrieved PosKitItemExclude record.</returns>
    Friend Shared Function GetDataRowLike(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbPosKitItemExclude.clsDrPosKitItemExclude
        Using TraceObject As New TraceObject()
            ' Nothing stays the result when the LIKE or '=' filters match no row.
            GetDataRowLike = Nothing
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim listFilter As New List(Of String)
                strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"

                ' String values use LIKE and all others use '=', so a pattern such as "AB%" can
                ' match several products, and only the first matching row is returned.
                For Each spParam In aspParams
                    If Not (spParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    If (TypeOf (spParam.Value) Is String) Then
                        listFilter.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        listFilter.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If
                Next
                If (listFilter.Count > 0) Then
                    strSQL &= " WHERE " & Join(listFilter.ToArray, " AND ")
                End If

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                    cmdToExecute.CommandTimeout = 60
                    ' The placeholders in the WHERE clause were built from these same parameter
                    ' names, so the two always line up as long as each name kept its '@'.
                    cmdToExecute.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmdToExecute)
                        Using dtPosKitItemExclude As New clsDtPosKitItemExclude()
                            daAdapter.Fill(dtPosKitItemExclude)
                            If (dtPosKitItemExclude.Rows.Count > 0) Then
                                ' Same cast rule as GetDataRow: the typed table's rows must be
                                ' clsDrPosKitItemExclude.
                                GetDataRowLike = CType(dtPosKitItemExclude.Rows(0), clsDrPosKitItemExclude)
                            End If
                        End Using
                    End Using
                End Using

            Catch exc As Threading.ThreadAbortException
                TraceObject.Exception(exc)
                Throw
            Catch exc As Exception
                TraceObject.Exception(exc)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataRow: Error retrieving data from table ""PosKitItemExclude"": " & exc.Message, exc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Retrieves the specified record of the PosKitItemExclude table into a <see cref="clsDrPosKitItemExclude">clsDrPosKitItemExclude</see>.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection.</param>
    ''' <param name="guidPosKitItemExcludeID">The PosKitItemExcludeID of the record to retrieve.</param>
    ''' <returns>A <b>clsDbPosKitItemExclude.clsDrPosKitItemExclude</b> containing the retrieved PosKitItemExclude record.</returns>
    Friend Shared Function GetDataRow(ByVal scConnection As SqlConnection, ByVal guidPosKitItemExcludeID As System.Guid) As clsDbPosKitItemExclude.clsDrPosKitItemExclude
        Using TraceObject As New TraceObject()
            ' Returned unchanged when no row has the given ID.
            GetDataRow = Nothing
            Try
                Dim strSQL As String
                ' Filters by ID through a parameter, so, unlike the filter overloads, nothing
                ' caller-supplied is concatenated into the SQL.
                strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude] WHERE [PosKitItemExcludeID] = @PosKitItemExcludeID"

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                    cmdToExecute.CommandTimeout = 60
                    ' The ID is bound here the same way as in GetDataSet, but the command runs on
                    ' the caller's connection.
                    cmdToExecute.Parameters.AddWithValue("@PosKitItemExcludeID", guidPosKitItemExcludeID)
                    Using daAdapter As New SqlDataAdapter(cmdToExecute)
                        Using dtPosKitItemExclude As New clsDtPosKitItemExclude()
                            daAdapter.Fill(dtPosKitItemExclude)
                            ' A missing ID leaves the Nothing set above; if several rows share the
                            ' ID, only the first one is returned.
                            If (dtPosKitItemExclude.Rows.Count > 0) Then
                                GetDataRow = CType(dtPosKitItemExclude.Rows(0), clsDrPosKitItemExclude)
                            End If
                        End Using
                    End Using
                End Using

            Catch exc As Threading.ThreadAbortException
                TraceObject.Exception(exc)
                Throw
            Catch exc As Exception
                TraceObject.Exception(exc)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataRow: Error retrieving data from table ""PosKitItemExclude"": " & exc.Message, exc)
            End Try
        End Using
    End Function

#End Region

#Region "GetDataTable Function"
    ''' <summary>
    ''' Retrieves all records from the PosKitItemExclude table into a clsDtPosKitItemExclude.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection.</param>
    ''' <returns>A <see cref="clsDtPosKitItemExclude">clsDtPosKitItemExclude</see> containing the records from the PosKitItemExclude table.</returns>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection) As clsDbPosKitItemExclude.clsDtPosKitItemExclude
        Using TraceObject As New TraceObject()
            Try
                Dim strSQL As String
                ' Loads every row of the table, with no filter and no ordering.
                strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                    cmdToExecute.CommandTimeout = 60
                    Using daAdapter As New SqlDataAdapter(cmdToExecute)
                        ' Unlike in the GetDataRow methods, the table is not put in a Using,
                        ' because it is returned and the caller takes ownership of it.
                        GetDataTable = New clsDtPosKitItemExclude()
                        ' Fill loads the rows directly into the typed table; an empty source table
                        ' gives an empty table, not Nothing.
                        daAdapter.Fill(GetDataTable)
                    End Using
                End Using

            Catch exc As Threading.ThreadAbortException
                TraceObject.Exception(exc)
                Throw
            Catch exc As Exception
                TraceObject.Exception(exc)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataTable: Error retrieving data from table ""PosKitItemExclude"": " & exc.Message, exc)
            End Try
        End Using
    End Function

#End Region

#Region "GetDataTableSort Function"
    ''' <summary>
    ''' Retrieves all records from the PosKitItemExclude table into a clsDtPosKitItemExclude.
    ''' </summary>
    ''' <param name="strOrderBy">The Sort (ORDER BY) string to apply when returning the records.</param>
    ''' <param name="scConnection">An open SqlConnection.</param>
    ''' <returns>A <see cref="clsDtPosKitItemExclude">clsDtPosKitItemExclude</see> containing the records from the PosKitItemExclude table.</returns>
    Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, ByVal scConnection As SqlConnection) As clsDbPosKitItemExclude.clsDtPosKitItemExclude
        Using TraceObject As New TraceObject()
            Try
                Dim strSQL As String
                ' Same sort check as GetDataSetLikeSort: a non-null sort must match
                ' g_strOrderByListPattern, and Nothing skips the check.
                If strOrderBy IsNot Nothing AndAlso Not System.Text.RegularExpressions.Regex.IsMatch(strOrderBy, g_strOrderByListPattern) Then Throw New ApplicationException("Invalid sort expression: " & strOrderBy)
                ' The sort comes before the connection in this method's parameter list, unlike the
                ' other connection-based methods. Null or empty gives ORDER BY (SELECT NULL),
                ' which leaves the order to the server.
                strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                    cmdToExecute.CommandTimeout = 60
                    Using daAdapter As New SqlDataAdapter(cmdToExecute)
                        ' The new table is handed to the caller, who owns it from here on.
                        GetDataTableSort = New clsDtPosKitItemExclude()
                        daAdapter.Fill(GetDataTableSort)
                    End Using
                End Using

            Catch exc As Threading.ThreadAbortException
                TraceObject.Exception(exc)
                Throw
            Catch exc As Exception
                TraceObject.Exception(exc)
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataTable: Error retrieving data from table ""PosKitItemExclude"": " & exc.Message, exc)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Retrieves the specified record of the PosKitItemExclude table into a clsDtPosKitItemExclude.
    ''' </summary>
    ''' <param name="scConnection">An open SqlConnection.</param>
    ''' <param name="aspParams">A ParamArray of SqlParameters to use to filter the returned rows, with the ColumnName as the ParameterName and the filter value as the Value.
    ''' An "=" filter is applied.</param>
    ''' <returns>A <see cref="clsDtPosKitItemExclude">clsDtPosKitItemExclude</see> containing the specified records from the PosKitItemExclude table.</returns>
    Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter) As clsDbPosKitItemExclude.clsDtPosKitItemExclude
        Using TraceObject As New TraceObject()
            Try
                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim listFilter As New List(Of String)
                strSQL = "SELECT [PosKitItemExcludeID], [PosKitItemID], [ProductCode], [PosKitItemExcludeIsActive], [PosKitItemExcludeCreated], [PosKitItemExcludeModified] FROM [PosKitItemExclude]"

                ' '=' predicates only; with no parameters, this overload returns the whole table
                ' just as GetDataTable(scConnection) does.
                For Each spParam In aspParams
                    If Not (spParam.ParameterName.StartsWith("@")) Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    listFilter.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next
                If (listFilter.Count > 0) Then
                    strSQL &= " WHERE " & Join(listFilter.ToArray, " AND ")
                End If

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                    cmdToExecute.CommandTimeout = 60
                    ' Parameter names must match the placeholders built above; each SqlParameter
                    ' instance is tied to this command after this call.
                    cmdToExecute.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlDataAdapter(cmdToExecute)
                        GetDataTable = New clsDtPosKitItemExclude()
                        ' All matching rows are returned in server order, because no ORDER BY is
                        ' added.
                        daAdapter.Fill(GetDataTable)
                    End Using
                End Using

            Catch exc As Threading.ThreadAbortException
                TraceObject.Exception(exc)
                Throw
            Catch exc As Exception
                TraceObject.Exception(exc)
                ' Validation errors from the '@' check reach the caller through this wrapper, with
                ' their original message appended.
                Throw New ApplicationException("clsDbPosKitItemExclude.GetDataTable: Error retrieving data from table ""PosKitItemExclude"": " & exc.Message, exc)
            End Try
        End Using
    End Function


#End Region

#End Region

End Class
#End Region

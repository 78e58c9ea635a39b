' Loads rows of the SubOperation table into the "SubOperation" table of a caller's DataSet. Every
' method runs the same fourteen-column SELECT. They differ in where the connection comes from
' (opened here from the shared connection string, or the caller's, optionally inside its
' transaction), in the filter (one ID, equality on named parameters, or LIKE for string values)
' and in whether an ORDER BY is appended. Values always travel as SqlParameters, while sort
' clauses and parameter names, which are pasted into the SQL text, first go through
' CheckSqlFragment. Every failure is handed to a TraceObject and, except a thread abort, rethrown
' wrapped in an ApplicationException.
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

Partial Public NotInheritable Class clsDbSubOperation


#Region "Fill"
    ''' <summary>
    ''' Opens and closes its own connection, so it needs no caller state beyond
    ''' g_strConnectionString being set. Matching rows land in dsDataSet's "SubOperation" table,
    ''' which the adapter creates if the DataSet has none. An ID with no row adds no rows rather
    ''' than raising an error.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal lngfldSubOperationID As Long)
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation] WHERE [fldSubOperationID] = @fldSubOperationID"

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        ' CommandTimeout is in seconds, so the query may run for a minute, twice
                        ' the ADO.NET default of 30, before it fails with a timeout that the
                        ' generic catch below wraps.
                        scCommand.CommandTimeout = 60
                        ' AddWithValue infers the SQL type from the Long argument and sends it as
                        ' bigint, so the ID never becomes part of the SQL text.
                        scCommand.Parameters.AddWithValue("@fldSubOperationID", lngfldSubOperationID)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            ' If the DataSet's "SubOperation" table already holds rows, Fill adds
                            ' to them. When that table has a primary key, rows with a matching key
                            ' are refreshed instead; otherwise a second call for the same ID
                            ' yields duplicate rows.
                            sdaAdapter.Fill(dsDataSet, "SubOperation")
                        End Using
                    End Using
                    ' This Close runs only on the success path; if an exception is thrown,
                    ' disposal at End Using still closes the connection.
                    scConnection.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                ' Any other exception is traced and rewrapped, with the original kept as
                ' InnerException and its message appended to the fixed text. This includes the
                ' ApplicationException raised by CheckSqlFragment or by the parameter-name check.
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.Fill: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same ID lookup as the Fill above, with its own connection, plus a caller-chosen ORDER BY.
    ''' The sort only matters if several rows share the ID.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal lngfldSubOperationID As Long)
        Using objTrace As New TraceObject
            Try
                ' Checked before the connection is opened, so a rejected clause never opens one.
                CheckSqlFragment(strOrderBy)
                ' An empty or Nothing strOrderBy becomes ORDER BY (SELECT NULL), which keeps the
                ' statement valid while imposing no order. For example, "fldSubOperationDate DESC"
                ' makes the text end "= @fldSubOperationID ORDER BY fldSubOperationDate DESC".
                Dim strSQL As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation] WHERE [fldSubOperationID] = @fldSubOperationID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scConnection As New SqlConnection(g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@fldSubOperationID", lngfldSubOperationID)
                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                            sdaAdapter.Fill(dsDataSet, "SubOperation")
                        End Using
                    End Using
                    scConnection.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Every method in this class uses the prefix "clsDbSubOperation.Fill", including
                ' the Sort and Like variants. The overload that failed is therefore found from the
                ' inner exception's stack trace, not from this message.
                Throw New ApplicationException("clsDbSubOperation.Fill: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "Fill using existing connection"
    ''' <summary>
    ''' Reads the whole table over the caller's connection, unfiltered and unsorted. A call with
    ''' just a DataSet and a connection binds here rather than to the ParamArray overload, because
    ''' VB prefers a candidate that needs no ParamArray expansion.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection)
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation]"

                ' The connection is neither opened nor disposed here. SqlDataAdapter.Fill opens a
                ' closed connection and closes it again afterwards, but leaves an already open one
                ' open, so the caller keeps ownership either way.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' No ORDER BY is sent, so rows arrive in whatever order the server returns
                        ' them.
                        sdaAdapter.Fill(dsDataSet, "SubOperation")
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.Fill: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Whole-table read over the caller's connection, sorted by strOrderBy.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection)
        Using objTrace As New TraceObject
            Try
                ' Any rejection is caught below and rewrapped. Callers therefore see an
                ' ApplicationException whose InnerException carries the "Invalid characters"
                ' message.
                CheckSqlFragment(strOrderBy)
                ' With strOrderBy "fldOperatorCode, fldSubOperationDate DESC" the statement ends
                ' "FROM [SubOperation] ORDER BY fldOperatorCode, fldSubOperationDate DESC".
                Dim strSQL As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "SubOperation")
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.Fill: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "Fill By SqlParameters"
    ''' <summary>
    ''' Builds the WHERE clause from the parameters themselves. Each parameter's name, minus the
    ''' "@", is taken as the column name and its value as the value to compare. All conditions are
    ''' joined with AND, so a row must match every supplied parameter.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim lstFilters As New List(Of String)

                Dim sp As SqlClient.SqlParameter

                strSQL = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation]"

                ' With no parameters the loop does nothing, no WHERE is added and the whole table
                ' is read, as in the two-argument Fill.
                For Each sp In aspParams
                    ' The same name text serves as the placeholder in the SQL, so it must carry
                    ' the "@" that SQL Server parameter markers need.
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    ' The name is pasted into the SQL twice, once inside [ ] as the column and
                    ' once as the placeholder, so it goes through the same check as sort clauses.
                    CheckSqlFragment(sp.ParameterName)
                    ' Parameters @fldOperatorCode = 7 and @fldSubOperationProcessed = False give
                    ' "[fldOperatorCode] = @fldOperatorCode AND [fldSubOperationProcessed] =
                    ' @fldSubOperationProcessed". A DBNull value compared with "=" matches no row
                    ' under SQL Server's default null handling.
                    lstFilters.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next

                If lstFilters.Count > 0 Then
                    strSQL &= " WHERE " & (Join(lstFilters.ToArray, " AND "))
                End If

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    ' The caller's SqlParameter objects join this command's collection. A
                    ' parameter can belong to only one collection at a time, and disposing the
                    ' command does not detach it. Passing the same instances to a second call
                    ' therefore raises an ArgumentException, which the generic catch wraps.
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "SubOperation")
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.Fill: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Combines the parameter filter with a sort, placing WHERE before ORDER BY in the built text
    ''' as SQL requires.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim lstFilters As New List(Of String)

                Dim sp As SqlClient.SqlParameter

                strSQL = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation]"

                For Each sp In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    CheckSqlFragment(sp.ParameterName)
                    lstFilters.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next

                If lstFilters.Count > 0 Then
                    strSQL &= " WHERE " & (Join(lstFilters.ToArray, " AND "))
                End If

                ' Here the sort clause is checked only after the filters are built, but still
                ' before any command exists, so a rejected clause never reaches the server.
                CheckSqlFragment(strOrderBy)
                ' One parameter @fldProductTypeID with strOrderBy "fldSubOperationDate" gives
                ' "WHERE [fldProductTypeID] = @fldProductTypeID ORDER BY fldSubOperationDate".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "SubOperation")
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.Fill: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim lstFilters As New List(Of String)

                Dim sp As SqlClient.SqlParameter

                strSQL = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation]"

                For Each sp In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    CheckSqlFragment(sp.ParameterName)
                    ' The choice rests on the runtime type of Value, not on the parameter's
                    ' SqlDbType. A number held as a string still gets LIKE, and a Nothing or
                    ' DBNull value gets "=".
                    If TypeOf sp.Value Is String Then
                        lstFilters.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        ' Numbers, dates, Booleans and DBNull fall through to plain equality,
                        ' exactly as in the non-Like Fill.
                        lstFilters.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next

                If lstFilters.Count > 0 Then
                    strSQL &= " WHERE " & (Join(lstFilters.ToArray, " AND "))
                End If

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "SubOperation")
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.Fill: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' FillLike's filter followed by the checked ORDER BY, in that order.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim lstFilters As New List(Of String)

                Dim sp As SqlClient.SqlParameter

                strSQL = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation]"

                For Each sp In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    CheckSqlFragment(sp.ParameterName)
                    If TypeOf sp.Value Is String Then
                        lstFilters.Add("[" & sp.ParameterName.Trim("@"c) & "] LIKE " & sp.ParameterName)
                    Else
                        lstFilters.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                    End If
                Next

                If lstFilters.Count > 0 Then
                    strSQL &= " WHERE " & (Join(lstFilters.ToArray, " AND "))
                End If

                ' Nothing and "" both pass this check, and the next line then turns them into
                ' ORDER BY (SELECT NULL).
                CheckSqlFragment(strOrderBy)
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "SubOperation")
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.Fill: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "Fill using existing connection"
    ''' <summary>
    ''' ID lookup over the caller's connection. Unlike the first Fill, it neither opens nor closes
    ''' the connection itself, leaving that to the adapter and the caller.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldSubOperationID As Long)
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation] WHERE [fldSubOperationID] = @fldSubOperationID"

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@fldSubOperationID", lngfldSubOperationID)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "SubOperation")
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.Fill: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Sorted form of the ID lookup on the caller's connection; the sort clause is validated before
    ''' the command is created.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldSubOperationID As Long)
        Using objTrace As New TraceObject
            Try
                CheckSqlFragment(strOrderBy)
                Dim strSQL As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation] WHERE [fldSubOperationID] = @fldSubOperationID ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@fldSubOperationID", lngfldSubOperationID)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "SubOperation")
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.Fill: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "Fill using existing connection and transaction"
    ''' <summary>
    ''' Whole-table read inside the caller's transaction. While a connection has a pending local
    ''' transaction, SqlClient refuses to run a command on it unless the command's Transaction is
    ''' set. That is why these variants pass stTransaction on, and it must belong to scConnection.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation]"

                ' Enlisting the command lets this read see rows the caller's transaction has
                ' written but not yet committed.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "SubOperation")
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.Fill: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Sorted whole-table read inside the caller's transaction, with the same (SELECT NULL)
    ''' fallback for an empty sort.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
        Using objTrace As New TraceObject
            Try
                CheckSqlFragment(strOrderBy)
                Dim strSQL As String = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "SubOperation")
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.Fill: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

#Region "Fill by SqlParameters using existing connection and transaction"
    ''' <summary>
    ''' Parameter-filtered read inside the caller's transaction; the WHERE clause is built exactly
    ''' as in the non-transaction Fill.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim lstFilters As New List(Of String)

                Dim sp As SqlClient.SqlParameter

                strSQL = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation]"

                For Each sp In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    CheckSqlFragment(sp.ParameterName)
                    lstFilters.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)

                Next

                If lstFilters.Count > 0 Then
                    strSQL &= " WHERE " & (Join(lstFilters.ToArray, " AND "))
                End If

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "SubOperation")
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.Fill: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Filtered and sorted read inside the caller's transaction, combining the equality filter with
    ''' the checked ORDER BY.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlClient.SqlParameter)
        Using objTrace As New TraceObject
            Try
                Dim strSQL As String
                Dim lstFilters As New List(Of String)

                Dim sp As SqlClient.SqlParameter

                strSQL = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], [fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], [fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], [SubOperationNotes] FROM [SubOperation]"

                For Each sp In aspParams
                    If Not sp.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & sp.ParameterName)
                    CheckSqlFragment(sp.ParameterName)
                    lstFilters.Add("[" & sp.ParameterName.Trim("@"c) & "] = " & sp.ParameterName)
                Next

                If lstFilters.Count > 0 Then
                    strSQL &= " WHERE " & (Join(lstFilters.ToArray, " AND "))
                End If

                ' As in the other sorted variants, the clause is checked after the filter text is
                ' built but before the command is created.
                CheckSqlFragment(strOrderBy)
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        sdaAdapter.Fill(dsDataSet, "SubOperation")
                    End Using
                End Using
            Catch exThread As Threading.ThreadAbortException
                objTrace.Exception(exThread)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.Fill: Error retrieving data from table ""SubOperation"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

    ' Sort clauses and parameter names are pasted into the SQL text, so only a list of column
    ' names (each with an optional ASC or DESC) or an "@" and a name are let through.
    Private Shared Sub CheckSqlFragment(ByVal strFragment As String)
        ' Nothing skips the check and "" matches the sort pattern, which allows an empty list, so
        ' both pass. So "[fldSubOperationDate] DESC, fldSubOperationID" and "@fldOperatorCode"
        ' pass, while a quote, semicolon, dash, parenthesis or further word is rejected.
        If strFragment IsNot Nothing AndAlso Not Regex.IsMatch(strFragment, g_strOrderByListPattern) AndAlso Not Regex.IsMatch(strFragment, "^@\w+$") Then
            ' Each method here calls this inside its Try block, so the exception reaches their
            ' callers wrapped once more by the generic catch, with this message as the inner one.
            Throw New ApplicationException("Invalid characters in SQL fragment: " & strFragment)
        End If
    End Sub

End Class

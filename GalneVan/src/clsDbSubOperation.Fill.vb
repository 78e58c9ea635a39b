' Reads rows of the SubOperation table into datasets by building parameterised SELECT statements
' at run time, and every method selects the same fourteen columns. The ParamArray methods turn
' each SqlParameter into a WHERE condition whose column is the parameter name without its '@',
' joined with AND; the Like methods use LIKE for String values and = for all other values. The
' GetDataSet and GetRecord functions run on a connection and transaction the caller supplies and
' return a new clsDsSubOperation, while the Fill methods open their own connection from
' g_strConnectionString and load the dataset the caller passes in. The Sort variants append an
' ORDER BY clause after any WHERE text. Each method runs inside a modPerformance.TraceObject and
' passes failures to its Exception method, rethrowing ThreadAbortException unchanged and wrapping
' every other exception in an ApplicationException that keeps the original as InnerException.
Option Strict On
Option Explicit On
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSubOperation

#Region " Get DataSet Like "

    ''' <summary>
    ''' Querieses the database and returns a dataset containing any records where the supplied parameters are like values in the corresponding fields.
    ''' </summary>
    Friend Shared Function GetDataSetLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSubOperation

        ' The WHERE text is built from aspParams first, and only then are the same parameter
        ' objects attached to the command, so each placeholder written into the SQL is bound by
        ' the parameter that produced it. With no parameters there is no WHERE and every row comes
        ' back. The caller owns scConnection and stTransaction: SqlDataAdapter.Fill opens a closed
        ' connection for the call and closes it again, and it leaves an already open one open.
        Using oTrace As New modPerformance.TraceObject
            ' Everything, including the '@' check below, runs inside this Try, so a badly named
            ' parameter also reaches the caller as the wrapped ApplicationException, with the '@'
            ' message appended to its text.
            Try

                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim lstrWhereElements As New List(Of String)

                strSQL = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], " &
                                "[fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], " &
                                "[fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], " &
                                "[SubOperationNotes] FROM [SubOperation]"

                For Each aspParam In aspParams
                    ' The parameter name serves as both the column name and the placeholder, so it
                    ' must start with '@'. The check runs before anything is sent to the server,
                    ' and one bad name rejects the whole call.
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' A String value is compared with LIKE, so callers put % or _ wildcards in the
                    ' value itself. Any other value, including DBNull or Nothing, takes the =
                    ' branch. Example: @fldProductTypeID = 3 and @fldSubOperationProductCode =
                    ' "AB%" give "[fldProductTypeID] = @fldProductTypeID AND
                    ' [fldSubOperationProductCode] LIKE @fldSubOperationProductCode".
                    If TypeOf aspParam.Value Is String Then
                        ' Trim("@"c) strips '@' from both ends, so "@fldOperatorCode" becomes
                        ' [fldOperatorCode]. The result must name a SubOperation column, or SQL
                        ' Server rejects the statement when it runs.
                        lstrWhereElements.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        ' With a DBNull value this comparison is column = NULL, which selects no
                        ' rows under the default ANSI_NULLS setting.
                        lstrWhereElements.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next ' aspParam

                ' Build the rest of the SQL string.
                If lstrWhereElements.Count > 0 Then strSQL &= " WHERE " & Join(lstrWhereElements.ToArray, " AND ")

                ' When the connection has a pending transaction, SqlCommand will not execute
                ' unless its Transaction is that transaction, so stTransaction must be the
                ' caller's active one. It may be Nothing when none is open.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    ' After sixty seconds the query fails with a timeout SqlException, which the
                    ' general catch below then wraps.
                    scCommand.CommandTimeout = 60
                    ' A SqlParameter can belong to only one SqlParameterCollection, and AddRange
                    ' throws for one that is already in another command's collection. Each call
                    ' therefore needs parameter objects that have not been added elsewhere.
                    scCommand.Parameters.AddRange(aspParams)

                    ' Fill writes into the "SubOperation" table of the new dataset and adds one
                    ' row per result. A query that matches nothing still returns the dataset, with
                    ' an empty table, rather than Nothing.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' Create DataSet
                        GetDataSetLike = New clsDsSubOperation
                        ' Fill DataSet
                        sdaAdapter.Fill(GetDataSetLike, "SubOperation")
                    End Using ' sdaAdapter
                End Using ' scCommand

            Catch ex1 As Threading.ThreadAbortException
                ' This catch comes first so that a thread abort is traced and rethrown as itself,
                ' with its stack intact, instead of being wrapped by the general handler.
                oTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                ' Every other failure is traced, then rethrown as an ApplicationException whose
                ' message is the prefix text plus the original message. This covers SQL errors,
                ' timeouts and the '@' check. The original exception stays available as
                ' InnerException for callers that need the SqlException details.
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.GetDataSet: Error retrieving data from table ""SubOperation"": " &
                        ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same filtering rules as GetDataSetLike, plus sorting. strOrderBy is appended to the SQL text
    ''' as written, so it must be an ORDER BY list of SubOperation columns, such as
    ''' "[fldSubOperationDate] DESC".
    ''' </summary>
    Friend Shared Function GetDataSetLikeSort(ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSubOperation

        ' Follows GetDataSetLike step for step and differs only in the ORDER BY clause placed
        ' after the WHERE text, where SQL requires it.
        Using oTrace As New modPerformance.TraceObject
            Try

                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim lstrWhereElements As New List(Of String)

                strSQL = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], " &
                                "[fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], " &
                                "[fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], " &
                                "[SubOperationNotes] FROM [SubOperation]"

                For Each aspParam In aspParams
                    ' The same '@' rule as GetDataSetLike applies: the name supplies both the
                    ' column and the placeholder.
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Only a String value gets LIKE here. Numbers, dates, booleans and DBNull all
                    ' get =.
                    If TypeOf aspParam.Value Is String Then
                        lstrWhereElements.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        lstrWhereElements.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next ' aspParam

                ' Build the rest of the SQL string.
                If lstrWhereElements.Count > 0 Then strSQL &= " WHERE " & Join(lstrWhereElements.ToArray, " AND ")
                ' Add the ORDER BY clause.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' When strOrderBy is Nothing or empty, the ORDER BY built above becomes "ORDER BY
                ' (SELECT NULL)". That is a valid expression which imposes no order, so the ORDER
                ' BY keyword, which is always appended, still produces SQL that parses. Example:
                ' strOrderBy "" with no parameters gives "... FROM [SubOperation] ORDER BY (SELECT
                ' NULL)".
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' Parameters are bound after the full text, including ORDER BY, is fixed. Only
                    ' the WHERE placeholders refer to them.
                    scCommand.Parameters.AddRange(aspParams)

                    ' The rows arrive in the requested order, and Fill adds them to the new table
                    ' in that same order.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' Create DataSet
                        GetDataSetLikeSort = New clsDsSubOperation
                        ' Fill DataSet
                        sdaAdapter.Fill(GetDataSetLikeSort, "SubOperation")
                    End Using ' sdaAdapter
                End Using ' scCommand

            Catch ex1 As Threading.ThreadAbortException
                ' Traced and rethrown unchanged, as in GetDataSetLike.
                oTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                ' The wrapping is the same as in GetDataSetLike: the original exception stays as
                ' InnerException.
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.GetDataSet: Error retrieving data from table ""SubOperation"": " &
                        ex.Message, ex)
            End Try
        End Using
    End Function
#End Region

#Region " Get DataSet "

    ''' <summary>
    ''' Querieses the database and returns a dataset containing the requested record.
    ''' </summary>
    ''' <param name="lngfldSubOperationID">Primary Key</param>
    Friend Shared Function GetDataSet(ByVal scConnection As SqlClient.SqlConnection,
                        ByVal stTransaction As SqlClient.SqlTransaction,
                        ByVal lngfldSubOperationID As Long) As clsDsSubOperation

        ' Looks rows up by fldSubOperationID alone with a fixed statement, so there are no
        ' parameter names to check. An ID with no matching row yields an empty SubOperation table
        ' rather than an error.
        Using oTrace As New modPerformance.TraceObject
            Try

                Dim strSQL As String

                strSQL = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], " &
                                "[fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], " &
                                "[fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], " &
                                "[SubOperationNotes] FROM [SubOperation] WHERE [fldSubOperationID] = @fldSubOperationID"

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' AddWithValue infers the SQL type from the Long argument, so the value is
                    ' sent as bigint.
                    scCommand.Parameters.AddWithValue("@fldSubOperationID", lngfldSubOperationID)

                    ' The connection and transaction rules are those of GetDataSetLike: Fill opens
                    ' a closed connection only for this call.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' Create DataSet
                        GetDataSet = New clsDsSubOperation
                        ' Fill DataSet
                        sdaAdapter.Fill(GetDataSet, "SubOperation")
                    End Using ' sdaAdapter
                End Using ' scCommand

            Catch ex1 As Threading.ThreadAbortException
                ' A thread abort passes through unwrapped.
                oTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                ' Errors are wrapped with this method's prefix text, and the cause is kept as
                ' InnerException.
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.GetDataSet: Error retrieving data from table ""SubOperation"": " &
                        ex.Message, ex)
            End Try
        End Using
    End Function
#End Region

#Region " Get Single Record DataSet "

    ''' <summary>
    ''' Querieses the database and returns a dataset containing the requested record.
    ''' </summary>
    ''' <param name="lngfldSubOperationID">Primary Key</param>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldSubOperationID As Long) As clsDsSubOperation

        ' Runs the same statement with the same binding as GetDataSet, and its error text carries
        ' the GetRecord prefix. It depends on the caller's connection and transaction in the same
        ' way.
        Using oTrace As New modPerformance.TraceObject
            Try

                Dim strSQL As String

                strSQL = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], " &
                                "[fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], " &
                                "[fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], " &
                                "[SubOperationNotes] FROM [SubOperation] WHERE [fldSubOperationID] = @fldSubOperationID"

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The Long argument is sent as bigint, and the placeholder name must match the
                    ' one written into the SQL text above.
                    scCommand.Parameters.AddWithValue("@fldSubOperationID", lngfldSubOperationID)

                    ' Zero matching rows leave the returned table empty.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' Create DataSet
                        GetRecord = New clsDsSubOperation
                        ' Fill DataSet
                        sdaAdapter.Fill(GetRecord, "SubOperation")
                    End Using ' sdaAdapter
                End Using ' scCommand

            Catch ex1 As Threading.ThreadAbortException
                ' The abort is rethrown as itself after tracing.
                oTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                ' Wrapped with the GetRecord prefix, with the original as InnerException.
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.GetRecord: Error retrieving data from table ""SubOperation"": " &
                        ex.Message, ex)
            End Try
        End Using
    End Function
#End Region

#Region " Get Single Record DataSet Params "

    ''' <summary>
    ''' Querieses the database and returns a dataset containing the requested record.
    ''' </summary>
    Friend Shared Function GetRecord(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSubOperation

        ' Unlike GetRecordLike, every parameter here becomes an = condition whatever its type. A
        ' String such as "AB%" for @fldSubOperationProductCode therefore matches only the literal
        ' code AB%, not codes that begin with AB. Nothing limits the result to one row, so all
        ' rows that match come back.
        Using oTrace As New modPerformance.TraceObject
            Try

                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim lstrWhereElements As New List(Of String)

                strSQL = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], " &
                                "[fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], " &
                                "[fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], " &
                                "[SubOperationNotes] FROM [SubOperation]"

                For Each aspParam In aspParams
                    ' Checked before the name is trimmed, so a name like "fldOperatorCode" is
                    ' rejected rather than bracketed.
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Example: @fldOperatorCode and @fldSubOperationKillNumber give "WHERE
                    ' [fldOperatorCode] = @fldOperatorCode AND [fldSubOperationKillNumber] =
                    ' @fldSubOperationKillNumber".
                    lstrWhereElements.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next ' aspParam

                ' Build the rest of the SQL string.
                If lstrWhereElements.Count > 0 Then strSQL &= " WHERE " & Join(lstrWhereElements.ToArray, " AND ")

                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The same one-collection rule for SqlParameter applies as in GetDataSetLike.
                    scCommand.Parameters.AddRange(aspParams)

                    ' The returned dataset holds every row that satisfies all conditions.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' Create DataSet
                        GetRecord = New clsDsSubOperation
                        ' Fill DataSet
                        sdaAdapter.Fill(GetRecord, "SubOperation")
                    End Using ' sdaAdapter
                End Using ' scCommand

            Catch ex1 As Threading.ThreadAbortException
                ' The thread abort is rethrown unchanged.
                oTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                ' Wrapped, with the original as InnerException.
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.GetRecord: Error retrieving data from table ""SubOperation"": " &
                        ex.Message, ex)
            End Try
        End Using
    End Function
#End Region

#Region " Get Single Record Like DataSet Params "

    ''' <summary>
    ''' Querieses the database and returns a dataset containing the requested record.
    ''' </summary>
    Friend Shared Function GetRecordLike(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDsSubOperation

        ' Builds exactly the same SQL as GetDataSetLike for the same parameters and differs only
        ' in its error prefix. Several matching rows all come back in the returned dataset.
        Using oTrace As New modPerformance.TraceObject
            Try

                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim lstrWhereElements As New List(Of String)

                strSQL = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], " &
                                "[fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], " &
                                "[fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], " &
                                "[SubOperationNotes] FROM [SubOperation]"

                For Each aspParam In aspParams
                    ' One bad name rejects the call before any SQL is built.
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' String values get LIKE; every other value, DBNull included, gets =.
                    If TypeOf aspParam.Value Is String Then
                        lstrWhereElements.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        lstrWhereElements.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next ' aspParam

                ' Build the rest of the SQL string.
                If lstrWhereElements.Count > 0 Then strSQL &= " WHERE " & Join(lstrWhereElements.ToArray, " AND ")


                ' Runs on the caller's connection and transaction under the same rules as
                ' GetDataSetLike.
                Using scCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' The parameter objects must not already belong to another command's
                    ' collection.
                    scCommand.Parameters.AddRange(aspParams)

                    ' A pattern that matches nothing leaves the table empty.
                    Using sdaAdapter As New SqlDataAdapter(scCommand)
                        ' Create DataSet
                        GetRecordLike = New clsDsSubOperation
                        ' Fill DataSet
                        sdaAdapter.Fill(GetRecordLike, "SubOperation")
                    End Using ' sdaAdapter
                End Using ' scCommand

            Catch ex1 As Threading.ThreadAbortException
                ' The thread abort passes through unchanged.
                oTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                ' Wrapped, with the original as InnerException.
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.GetRecord: Error retrieving data from table ""SubOperation"": " &
                        ex.Message, ex)
            End Try
        End Using
    End Function
#End Region

#Region " Fill DataSet "

    ''' <summary>
    ''' Loads a dataset with the entire dataset.
    ''' </summary>
    ''' <param name="dsDataSet">Target dataset (need not be typed); will generally be a clsDsSubOperation</param>
    ''' <remarks>Fills the "SubOperation" table</remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet)

        ' Reads every row with no filter, on a connection it opens and disposes itself, so it
        ' never joins a caller's transaction. Fill adds a "SubOperation" table to the dataset if
        ' the dataset lacks one. Rows are added to whatever the table already holds; when the
        ' table has a primary key, incoming rows with a matching key update the existing rows
        ' instead of duplicating them.
        Using oTrace As New modPerformance.TraceObject
            Try

                Dim strSQL As String

                strSQL = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], " &
                                "[fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], " &
                                "[fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], " &
                                "[SubOperationNotes] FROM [SubOperation]"

                ' Create Connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' Because the connection is already open, Fill uses it as it is and leaves it
                    ' open for the Close below.
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        ' The sixty-second limit covers reading the whole table in one command.
                        scCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ' Fill DataSet
                            sdaAdapter.Fill(dsDataSet, "SubOperation")
                        End Using ' sdaAdapter
                    End Using ' scCommand

                    ' On success Close releases the connection. If an exception occurs, the
                    ' enclosing Using disposes it instead, so the connection is released on both
                    ' paths.
                    scConnection.Close()
                End Using ' scConnection

            Catch ex1 As Threading.ThreadAbortException
                ' The thread abort is traced and rethrown as itself.
                oTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                ' Wrapped with the Fill prefix, with the original as InnerException.
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.Fill: Error retrieving data from table ""SubOperation"": " &
                        ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

#Region " Fill DataSet Sort "

    ''' <summary>
    ''' Loads a dataset with the entire dataset.
    ''' </summary>
    ''' <param name="dsDataSet">Target dataset (need not be typed); will generally be a clsDsSubOperation</param>
    ''' <remarks>Fills the "SubOperation" table</remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String)

        ' Returns every row of SubOperation in strOrderBy order. strOrderBy follows the same rules
        ' as in GetDataSetLikeSort.
        Using oTrace As New modPerformance.TraceObject
            ' The rows are added to the existing table, so the requested order describes only the
            ' newly added rows; the whole table follows it only when the table starts empty and
            ' has no key collisions.
            Try

                Dim strSQL As String

                ' There is no WHERE here, so the ORDER BY text follows [SubOperation] directly.
                ' Example: "[fldOperatorCode], [fldSubOperationID]" gives "... FROM [SubOperation]
                ' ORDER BY [fldOperatorCode], [fldSubOperationID]".
                strSQL = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], " &
                                "[fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], " &
                                "[fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], " &
                                "[SubOperationNotes] FROM [SubOperation] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Create Connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' This private connection is opened and closed around a single read, outside
                    ' any transaction.
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ' Fill DataSet
                            sdaAdapter.Fill(dsDataSet, "SubOperation")
                        End Using ' sdaAdapter
                    End Using ' scCommand

                    ' The Using disposes the connection on the exception path.
                    scConnection.Close()
                End Using ' scConnection

            Catch ex1 As Threading.ThreadAbortException
                ' The thread abort is rethrown unchanged.
                oTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                ' Wrapped with the Fill prefix, with the original as InnerException.
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.Fill: Error retrieving data from table ""SubOperation"": " &
                        ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

#Region " Fill DataSet Parameterised "

    ''' <summary>
    ''' Loads a dataset with matching records.
    ''' </summary>
    ''' <param name="dsDataSet">Target dataset (need not be typed); will generally be a clsDsSubOperation</param>
    ''' <param name="aspParams">Fields and values to be searched for</param>
    ''' <remarks>Fills the "SubOperation" table</remarks>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)

        ' Exact-match filter on its own connection. Every parameter becomes an = condition, as in
        ' the ParamArray GetRecord, and the rows are added to dsDataSet rather than returned. An
        ' empty aspParams array gives no WHERE and loads the same rows as Fill(dsDataSet).
        Using oTrace As New modPerformance.TraceObject
            Try

                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim lstrWhereElements As New List(Of String)

                strSQL = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], " &
                                "[fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], " &
                                "[fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], " &
                                "[SubOperationNotes] FROM [SubOperation]"

                For Each aspParam In aspParams
                    ' Each name supplies both the column and the placeholder, so it must carry a
                    ' leading '@'.
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Strings are compared with =, so wildcard characters in a value are matched
                    ' literally.
                    lstrWhereElements.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next ' aspParam

                ' Build the rest of the SQL string.
                If lstrWhereElements.Count > 0 Then strSQL &= " WHERE " & Join(lstrWhereElements.ToArray, " AND ")

                ' Create Connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' The connection comes from g_strConnectionString and is separate from any
                    ' caller connection or transaction.
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' These parameter objects must not already belong to another command.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ' Fill DataSet
                            sdaAdapter.Fill(dsDataSet, "SubOperation")
                        End Using ' sdaAdapter
                    End Using ' scCommand

                    ' Releases the connection on success; the Using covers the failure path.
                    scConnection.Close()
                End Using ' scConnection

            Catch ex1 As Threading.ThreadAbortException
                ' The thread abort is rethrown unchanged.
                oTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                ' Wrapped with the Fill prefix, with the original as InnerException.
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.Fill: Error retrieving data from table ""SubOperation"": " &
                        ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

#Region " Fill DataSet Parameterised Sort "

    ''' <summary>
    ''' Loads a dataset with matching records.
    ''' </summary>
    ''' <param name="dsDataSet">Target dataset (need not be typed); will generally be a clsDsSubOperation</param>
    ''' <param name="strOrderBy">Fields to sort by</param>
    ''' <param name="aspParams">Fields and values to be searched for</param>
    ''' <remarks>Fills the "SubOperation" table</remarks>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)

        ' Exact-match filter with sorting. strOrderBy is appended after the WHERE text and must be
        ' a list of SubOperation columns.
        Using oTrace As New modPerformance.TraceObject
            ' Example: @fldOperatorCode with strOrderBy "[fldSubOperationDate]" gives "... WHERE
            ' [fldOperatorCode] = @fldOperatorCode ORDER BY [fldSubOperationDate]". A Nothing or
            ' empty strOrderBy falls back to ORDER BY (SELECT NULL), and with no parameters the
            ' clause follows FROM directly.
            Try

                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim lstrWhereElements As New List(Of String)

                strSQL = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], " &
                                "[fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], " &
                                "[fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], " &
                                "[SubOperationNotes] FROM [SubOperation]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        ' Rejects the call before any SQL is built.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Every value is compared with =, whatever its type.
                    lstrWhereElements.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                Next ' aspParam

                ' Build the rest of the SQL string.
                If lstrWhereElements.Count > 0 Then strSQL &= " WHERE " & Join(lstrWhereElements.ToArray, " AND ")
                ' Add the ORDER BY clause.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Create Connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' A private connection, as in the other Fill methods, so no caller transaction
                    ' applies.
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Bound after the whole text is built; only the WHERE placeholders use
                        ' these parameters.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ' Fill DataSet
                            sdaAdapter.Fill(dsDataSet, "SubOperation")
                        End Using ' sdaAdapter
                    End Using ' scCommand

                    ' Released here on success, and by the Using otherwise.
                    scConnection.Close()
                End Using ' scConnection

            Catch ex1 As Threading.ThreadAbortException
                ' The thread abort is rethrown unchanged.
                oTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                ' Wrapped with the Fill prefix, with the original as InnerException.
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.Fill: Error retrieving data from table ""SubOperation"": " &
                        ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

#Region " Fill DataSet Parameterised Like "

    ''' <summary>
    ''' Loads a dataset with matching records.
    ''' </summary>
    ''' <param name="dsDataSet">Target dataset (need not be typed); will generally be a clsDsSubOperation</param>
    ''' <param name="aspParams">Fields and values to be searched for</param>
    ''' <remarks>Fills the "SubOperation" table</remarks>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal ParamArray aspParams() As SqlParameter)

        ' Pattern filter on its own connection. It applies the same LIKE/= rules as
        ' GetDataSetLike, but the rows go into the caller's dataset and no transaction is
        ' involved. Rows already in the table stay, and rows whose primary key matches are
        ' updated.
        Using oTrace As New modPerformance.TraceObject
            Try

                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim lstrWhereElements As New List(Of String)

                strSQL = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], " &
                                "[fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], " &
                                "[fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], " &
                                "[SubOperationNotes] FROM [SubOperation]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        ' One badly named parameter rejects the whole call.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' LIKE only for String values. Example: @fldSubOperationProductEAN = "50%"
                    ' loads every row whose EAN starts with 50.
                    If TypeOf aspParam.Value Is String Then
                        lstrWhereElements.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        lstrWhereElements.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next ' aspParam

                ' Build the rest of the SQL string.
                If lstrWhereElements.Count > 0 Then strSQL &= " WHERE " & Join(lstrWhereElements.ToArray, " AND ")

                ' Create Connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' Opened here, so Fill leaves the connection open until the Close below.
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' The one-collection rule for SqlParameter applies here too.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ' Fill DataSet
                            sdaAdapter.Fill(dsDataSet, "SubOperation")
                        End Using ' sdaAdapter
                    End Using ' scCommand

                    ' Releases the connection on success; the Using covers the failure path.
                    scConnection.Close()
                End Using ' scConnection

            Catch ex1 As Threading.ThreadAbortException
                ' The thread abort is rethrown unchanged.
                oTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                ' Wrapped with the Fill prefix, with the original as InnerException.
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.Fill: Error retrieving data from table ""SubOperation"": " &
                        ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

#Region " Fill DataSet Parameterised Like Sort "

    ''' <summary>
    ''' Loads a dataset with matching records.
    ''' </summary>
    ''' <param name="dsDataSet">Target dataset (need not be typed); will generally be a clsDsSubOperation</param>
    ''' <param name="strOrderBy">Fields to sort by</param>
    ''' <param name="aspParams">Fields and values to be searched for</param>
    ''' <remarks>Fills the "SubOperation" table</remarks>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal ParamArray aspParams() As SqlParameter)

        ' Pattern filter with sorting on a private connection. strOrderBy goes after the WHERE
        ' text.
        Using oTrace As New modPerformance.TraceObject
            ' Example: @fldSubOperationProductCode = "AB%" with strOrderBy
            ' "[fldSubOperationWeight] DESC" gives "... WHERE [fldSubOperationProductCode] LIKE
            ' @fldSubOperationProductCode ORDER BY [fldSubOperationWeight] DESC". A Nothing or
            ' empty strOrderBy becomes ORDER BY (SELECT NULL).
            Try

                Dim strSQL As String
                Dim aspParam As SqlParameter
                Dim lstrWhereElements As New List(Of String)

                strSQL = "SELECT [fldSubOperationID], [fldSubOperationDate], [fldSubOperationWeight], [fldOperatorCode], [fldProductTypeID], " &
                                "[fldSubOperationTransactionID], [fldSubOperationKillNumber], [fldSubOperationProductEAN], [fldSubOperationProcessed], " &
                                "[fldSubOperationCount], [fldSubOperationExported], [fldSubOperationProductCode], [SubOperationMachineName], " &
                                "[SubOperationNotes] FROM [SubOperation]"

                For Each aspParam In aspParams
                    If Not aspParam.ParameterName.StartsWith("@") Then
                        ' The check runs before anything is sent to the server.
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & aspParam.ParameterName)
                    End If
                    ' Strings get LIKE and all other values get =, as in FillLike.
                    If TypeOf aspParam.Value Is String Then
                        lstrWhereElements.Add("[" & aspParam.ParameterName.Trim("@"c) & "] LIKE " & aspParam.ParameterName)
                    Else
                        lstrWhereElements.Add("[" & aspParam.ParameterName.Trim("@"c) & "] = " & aspParam.ParameterName)
                    End If
                Next ' aspParam

                ' Build the rest of the SQL string.
                If lstrWhereElements.Count > 0 Then strSQL &= " WHERE " & Join(lstrWhereElements.ToArray, " AND ")
                ' Add the ORDER BY clause.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' Create Connection
                Using scConnection As New SqlConnection(g_strConnectionString)
                    ' Opened outside any caller transaction.
                    scConnection.Open()

                    Using scCommand As New SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        ' Parameters are bound after the ORDER BY is appended; their names must
                        ' match the WHERE placeholders.
                        scCommand.Parameters.AddRange(aspParams)

                        Using sdaAdapter As New SqlDataAdapter(scCommand)
                            ' Fill DataSet
                            sdaAdapter.Fill(dsDataSet, "SubOperation")
                        End Using ' sdaAdapter
                    End Using ' scCommand

                    ' Released on success; the Using covers the failure path.
                    scConnection.Close()
                End Using ' scConnection

            Catch ex1 As Threading.ThreadAbortException
                ' The thread abort is rethrown unchanged.
                oTrace.Exception(ex1)
                Throw
            Catch ex As Exception
                ' Wrapped with the Fill prefix, with the original as InnerException.
                oTrace.Exception(ex)
                Throw New ApplicationException("clsDbSubOperation.Fill: Error retrieving data from table ""SubOperation"": " &
                        ex.Message, ex)
            End Try
        End Using
    End Sub
#End Region

End Class

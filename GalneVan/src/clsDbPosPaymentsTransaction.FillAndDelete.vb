' Reads rows of the PosPaymentsTransaction table into a caller's DataSet and deletes rows from it,
' through shared overloads that differ by where the connection comes from, whether a transaction
' is attached, how rows are filtered and whether they are sorted. Every read selects the same
' thirteen columns and lets SqlDataAdapter.Fill load them into a DataTable named
' PosPaymentsTransaction, while deletes run through ExecuteNonQuery. Filters come either from one
' TransactionGuid value or from a ParamArray of SqlParameter objects whose names, minus the '@',
' are used as column names and joined with AND. Each method wraps its work in a TraceObject,
' passes any exception to it, rethrows a ThreadAbortException unchanged and wraps anything else in
' an ApplicationException.
Imports System.Data.SqlClient
Partial Public NotInheritable Class clsDbPosPaymentsTransaction

    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        ' The Using block disposes the TraceObject on every exit path, including after the Catch
        ' blocks rethrow.
        Using trcObject As New TraceObject

            Try

                Dim strSQL As String
                Dim spParam As SqlParameter
                ' Holds one condition per parameter, in the order the parameters were passed; they
                ' are joined with AND further down.
                Dim lstConditions As New List(Of String)

                ' The column list is repeated verbatim in every read, so a column added to the
                ' table has to be added to each SELECT before the DataTable will carry it.
                strSQL = "SELECT " & _
                         "[TransactionGuid], " & _
                         "[TransactionSaleID], " & _
                         "[TransactionPaymentID], " & _
                         "[TransactionAmount], " & _
                         "[TransactionAmount2], " & _
                         "[TransactonReceipt], " & _
                         "[TransactionRef], " & _
                         "[TransactionAuthNo], " & _
                         "[TransactionTimestamp], " & _
                         "[TransactionReversed], " & _
                         "[TransactionReversal], " & _
                         "[TransactionReversalOf], " & _
                         "[TransactionAmountRounded] FROM [PosPaymentsTransaction]"

                ' A Nothing element in aspParams fails on ParameterName with a
                ' NullReferenceException, which the general Catch then wraps.
                For Each spParam In aspParams

                    ' This check runs inside the Try, so its ApplicationException is caught by the
                    ' general Catch below and wrapped again; the caller sees the outer Fill
                    ' message with this text appended.
                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' TypeOf is False for Nothing and for DBNull, so those values take the '='
                    ' branch, and a DBNull compared with '=' matches no rows under SQL Server's
                    ' default NULL rules.
                    If TypeOf spParam.Value Is String Then
                        ' Trim strips every leading and trailing '@', so "@TransactionRef" becomes
                        ' the column [TransactionRef]; apart from the prefix, the parameter name
                        ' must therefore match a column name exactly.
                        lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If

                Next

                ' The WHERE is only added when at least one condition exists, because a bare WHERE
                ' would be invalid SQL.
                If lstConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstConditions.ToArray, " AND ")
                End If

                ' CreateCommand binds the command to scConnection with no transaction.
                ' SqlDataAdapter.Fill opens a closed connection and closes it again afterwards,
                ' and it leaves an already open connection open.
                Using cmdCommand As SqlCommand = scConnection.CreateCommand
                    cmdCommand.CommandText = strSQL
                    ' CommandTimeout is in seconds, so a query that runs longer than one minute
                    ' raises a SqlException, which the general Catch wraps.
                    cmdCommand.CommandTimeout = 60

                    ' The caller's SqlParameter objects are attached to this command. AddRange
                    ' throws if a parameter is already held by another command's collection, so
                    ' each call needs parameter objects that are not in use elsewhere.
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        ' Rows go into the DataTable named PosPaymentsTransaction, which Fill
                        ' creates if the DataSet lacks it. An existing table keeps its rows and
                        ' receives these as well, so without a primary key a repeated call adds
                        ' the same rows twice.
                        adpAdapter.Fill(dsDataSet, "PosPaymentsTransaction")
                    End Using
                End Using

            Catch exError As System.Threading.ThreadAbortException
                ' Both Catch blocks hand the exception to trcObject before rethrowing, so nothing
                ' is swallowed here.
                trcObject.Exception(exError)

                ' A bare Throw keeps the original exception and stack trace. This Catch must stay
                ' above the general one, because Catch clauses are tested in order.
                Throw

            Catch exError As Exception
                trcObject.Exception(exError)

                ' The original exception is kept as InnerException, and its message is appended so
                ' that the cause shows without unwrapping.
                Throw New ApplicationException("clsDbPosPaymentsTransaction.Fill: Error retrieving data from table ""PosPaymentsTransaction"": " & exError.Message, exError)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Uses the same LIKE-or-equals filter building as the first FillLike, then adds an ORDER BY
    ''' after the optional WHERE.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        Using trcObject As New TraceObject

            Try

                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstConditions As New List(Of String)

                strSQL = "SELECT " & _
                         "[TransactionGuid], " & _
                         "[TransactionSaleID], " & _
                         "[TransactionPaymentID], " & _
                         "[TransactionAmount], " & _
                         "[TransactionAmount2], " & _
                         "[TransactonReceipt], " & _
                         "[TransactionRef], " & _
                         "[TransactionAuthNo], " & _
                         "[TransactionTimestamp], " & _
                         "[TransactionReversed], " & _
                         "[TransactionReversal], " & _
                         "[TransactionReversalOf], " & _
                         "[TransactionAmountRounded] FROM [PosPaymentsTransaction]"

                ' A parameter without the '@' prefix aborts the call before any SQL is sent.
                For Each spParam In aspParams

                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    If TypeOf spParam.Value Is String Then
                        lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If

                Next

                ' SQL requires the WHERE clause before the ORDER BY that follows. When strOrderBy
                ' is empty or Nothing, the fallback (SELECT NULL) keeps the ORDER BY syntax valid
                ' without imposing any row order.
                If lstConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstConditions.ToArray, " AND ")
                End If

                ' strOrderBy is appended as written, so it must be a complete SQL ORDER BY list
                ' such as "[TransactionTimestamp] DESC".
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdCommand As SqlCommand = scConnection.CreateCommand
                    cmdCommand.CommandText = strSQL
                    cmdCommand.CommandTimeout = 60

                    ' The parameters are attached only after CommandText is final; their names
                    ' must match the placeholders built above, and they do, because each
                    ' placeholder is the parameter's own name.
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        ' Without a primary key on the DataTable, rows from a repeated call are
                        ' appended after the existing ones rather than re-sorted with them.
                        adpAdapter.Fill(dsDataSet, "PosPaymentsTransaction")
                    End Using
                End Using

            Catch exError As System.Threading.ThreadAbortException
                trcObject.Exception(exError)

                Throw

            Catch exError As Exception
                trcObject.Exception(exError)

                Throw New ApplicationException("clsDbPosPaymentsTransaction.Fill: Error retrieving data from table ""PosPaymentsTransaction"": " & exError.Message, exError)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads the row or rows whose TransactionGuid equals the given value. No match is not an
    ''' error: Fill simply adds no rows.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal guidTransactionGuid As Guid)

        Using trcObject As New TraceObject

            Try

                Dim strSQL As String

                strSQL = "SELECT " & _
                         "[TransactionGuid], " & _
                         "[TransactionSaleID], " & _
                         "[TransactionPaymentID], " & _
                         "[TransactionAmount], " & _
                         "[TransactionAmount2], " & _
                         "[TransactonReceipt], " & _
                         "[TransactionRef], " & _
                         "[TransactionAuthNo], " & _
                         "[TransactionTimestamp], " & _
                         "[TransactionReversed], " & _
                         "[TransactionReversal], " & _
                         "[TransactionReversalOf], " & _
                         "[TransactionAmountRounded] FROM [PosPaymentsTransaction] WHERE [TransactionGuid] = @TransactionGuid"

                ' No transaction is attached here, so this overload suits connections without a
                ' pending local transaction.
                Using cmdCommand As SqlCommand = scConnection.CreateCommand
                    cmdCommand.CommandText = strSQL
                    cmdCommand.CommandTimeout = 60

                    ' AddWithValue infers the SQL type from the Guid value, which maps to
                    ' uniqueidentifier.
                    cmdCommand.Parameters.AddWithValue("@TransactionGuid", guidTransactionGuid)

                    ' The adapter opens and closes scConnection itself if the caller passed it
                    ' closed.
                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        adpAdapter.Fill(dsDataSet, "PosPaymentsTransaction")
                    End Using
                End Using

            Catch exError As System.Threading.ThreadAbortException
                trcObject.Exception(exError)

                Throw

            Catch exError As Exception
                trcObject.Exception(exError)

                Throw New ApplicationException("clsDbPosPaymentsTransaction.Fill: Error retrieving data from table ""PosPaymentsTransaction"": " & exError.Message, exError)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs the same key lookup and appends the sort; the ORDER BY only changes the result if more
    ''' than one row shares the TransactionGuid.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal guidTransactionGuid As Guid)

        Using trcObject As New TraceObject

            Try

                Dim strSQL As String

                ' strOrderBy is concatenated into the statement text rather than passed as a
                ' parameter. Empty or Nothing falls back to (SELECT NULL), which satisfies the
                ' ORDER BY syntax without sorting.
                strSQL = "SELECT " & _
                         "[TransactionGuid], " & _
                         "[TransactionSaleID], " & _
                         "[TransactionPaymentID], " & _
                         "[TransactionAmount], " & _
                         "[TransactionAmount2], " & _
                         "[TransactonReceipt], " & _
                         "[TransactionRef], " & _
                         "[TransactionAuthNo], " & _
                         "[TransactionTimestamp], " & _
                         "[TransactionReversed], " & _
                         "[TransactionReversal], " & _
                         "[TransactionReversalOf], " & _
                         "[TransactionAmountRounded] FROM [PosPaymentsTransaction] WHERE [TransactionGuid] = @TransactionGuid ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdCommand As SqlCommand = scConnection.CreateCommand
                    cmdCommand.CommandText = strSQL
                    cmdCommand.CommandTimeout = 60

                    cmdCommand.Parameters.AddWithValue("@TransactionGuid", guidTransactionGuid)

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        adpAdapter.Fill(dsDataSet, "PosPaymentsTransaction")
                    End Using
                End Using

            Catch exError As System.Threading.ThreadAbortException
                trcObject.Exception(exError)

                Throw

            Catch exError As Exception
                trcObject.Exception(exError)

                Throw New ApplicationException("clsDbPosPaymentsTransaction.Fill: Error retrieving data from table ""PosPaymentsTransaction"": " & exError.Message, exError)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Loads the whole table, unfiltered, through a command enlisted in stTransaction. The read
    ''' therefore sees changes already made within that transaction and runs under its isolation
    ''' level.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

        Using trcObject As New TraceObject

            Try

                Dim strSQL As String

                strSQL = "SELECT " & _
                         "[TransactionGuid], " & _
                         "[TransactionSaleID], " & _
                         "[TransactionPaymentID], " & _
                         "[TransactionAmount], " & _
                         "[TransactionAmount2], " & _
                         "[TransactonReceipt], " & _
                         "[TransactionRef], " & _
                         "[TransactionAuthNo], " & _
                         "[TransactionTimestamp], " & _
                         "[TransactionReversed], " & _
                         "[TransactionReversal], " & _
                         "[TransactionReversalOf], " & _
                         "[TransactionAmountRounded] FROM [PosPaymentsTransaction]"

                ' Passing stTransaction is required when scConnection has a pending local
                ' transaction, because SqlClient refuses to execute a command on such a connection
                ' unless the command carries that transaction.
                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        ' An empty table still leaves the DataTable in the DataSet, with its
                        ' schema and zero rows.
                        adpAdapter.Fill(dsDataSet, "PosPaymentsTransaction")
                    End Using
                End Using

            Catch exError As System.Threading.ThreadAbortException
                trcObject.Exception(exError)

                Throw

            Catch exError As Exception
                trcObject.Exception(exError)

                Throw New ApplicationException("clsDbPosPaymentsTransaction.Fill: Error retrieving data from table ""PosPaymentsTransaction"": " & exError.Message, exError)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Reads the whole table inside stTransaction, sorted by strOrderBy, or in no particular order
    ''' when strOrderBy is empty.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction)

        Using trcObject As New TraceObject

            Try

                Dim strSQL As String

                strSQL = "SELECT " & _
                         "[TransactionGuid], " & _
                         "[TransactionSaleID], " & _
                         "[TransactionPaymentID], " & _
                         "[TransactionAmount], " & _
                         "[TransactionAmount2], " & _
                         "[TransactonReceipt], " & _
                         "[TransactionRef], " & _
                         "[TransactionAuthNo], " & _
                         "[TransactionTimestamp], " & _
                         "[TransactionReversed], " & _
                         "[TransactionReversal], " & _
                         "[TransactionReversalOf], " & _
                         "[TransactionAmountRounded] FROM [PosPaymentsTransaction] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' The command is built with the caller's transaction, so the read runs as part of
                ' it.
                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        adpAdapter.Fill(dsDataSet, "PosPaymentsTransaction")
                    End Using
                End Using

            Catch exError As System.Threading.ThreadAbortException
                trcObject.Exception(exError)

                Throw

            Catch exError As Exception
                trcObject.Exception(exError)

                Throw New ApplicationException("clsDbPosPaymentsTransaction.Fill: Error retrieving data from table ""PosPaymentsTransaction"": " & exError.Message, exError)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Unlike the FillLike overloads, every parameter here becomes an '=' condition, string values
    ''' included, so '%' or '_' in a string is matched literally. No parameters means the whole
    ''' table is loaded inside stTransaction.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

        Using trcObject As New TraceObject

            Try

                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstConditions As New List(Of String)

                strSQL = "SELECT " & _
                         "[TransactionGuid], " & _
                         "[TransactionSaleID], " & _
                         "[TransactionPaymentID], " & _
                         "[TransactionAmount], " & _
                         "[TransactionAmount2], " & _
                         "[TransactonReceipt], " & _
                         "[TransactionRef], " & _
                         "[TransactionAuthNo], " & _
                         "[TransactionTimestamp], " & _
                         "[TransactionReversed], " & _
                         "[TransactionReversal], " & _
                         "[TransactionReversalOf], " & _
                         "[TransactionAmountRounded] FROM [PosPaymentsTransaction]"

                For Each spParam In aspParams

                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' For example, @TransactionPaymentID = 3 and @TransactionReversed = False give
                    ' WHERE [TransactionPaymentID] = @TransactionPaymentID AND
                    ' [TransactionReversed] = @TransactionReversed.
                    lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

                Next

                If lstConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstConditions.ToArray, " AND ")
                End If

                ' Enlisting in stTransaction lets the filtered read see rows that the same
                ' transaction has already changed.
                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60

                    ' Each name in aspParams appears as a placeholder in the statement, so the
                    ' collection and the SQL text line up one to one.
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        adpAdapter.Fill(dsDataSet, "PosPaymentsTransaction")
                    End Using
                End Using

            Catch exError As System.Threading.ThreadAbortException
                trcObject.Exception(exError)

                Throw

            Catch exError As Exception
                trcObject.Exception(exError)

                Throw New ApplicationException("clsDbPosPaymentsTransaction.Fill: Error retrieving data from table ""PosPaymentsTransaction"": " & exError.Message, exError)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Filters by equality inside stTransaction and then applies the optional sort; string values
    ''' are not treated as LIKE patterns here.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

        Using trcObject As New TraceObject

            Try

                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstConditions As New List(Of String)

                strSQL = "SELECT " & _
                         "[TransactionGuid], " & _
                         "[TransactionSaleID], " & _
                         "[TransactionPaymentID], " & _
                         "[TransactionAmount], " & _
                         "[TransactionAmount2], " & _
                         "[TransactonReceipt], " & _
                         "[TransactionRef], " & _
                         "[TransactionAuthNo], " & _
                         "[TransactionTimestamp], " & _
                         "[TransactionReversed], " & _
                         "[TransactionReversal], " & _
                         "[TransactionReversalOf], " & _
                         "[TransactionAmountRounded] FROM [PosPaymentsTransaction]"

                For Each spParam In aspParams

                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The column name comes from the parameter name and is not checked against the
                    ' table, so an unknown name fails on the server as an invalid column and is
                    ' wrapped by the general Catch.
                    lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

                Next

                If lstConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstConditions.ToArray, " AND ")
                End If

                ' ORDER BY is appended after the optional WHERE, so it stays last in the statement
                ' even when no parameters were given.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60

                    cmdCommand.Parameters.AddRange(aspParams)

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        adpAdapter.Fill(dsDataSet, "PosPaymentsTransaction")
                    End Using
                End Using

            Catch exError As System.Threading.ThreadAbortException
                trcObject.Exception(exError)

                Throw

            Catch exError As Exception
                trcObject.Exception(exError)

                Throw New ApplicationException("clsDbPosPaymentsTransaction.Fill: Error retrieving data from table ""PosPaymentsTransaction"": " & exError.Message, exError)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Transactional counterpart of the first FillLike: LIKE for string values and '=' otherwise,
    ''' joined with AND and run inside stTransaction.
    ''' </summary>
    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

        Using trcObject As New TraceObject

            Try

                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstConditions As New List(Of String)

                strSQL = "SELECT " & _
                         "[TransactionGuid], " & _
                         "[TransactionSaleID], " & _
                         "[TransactionPaymentID], " & _
                         "[TransactionAmount], " & _
                         "[TransactionAmount2], " & _
                         "[TransactonReceipt], " & _
                         "[TransactionRef], " & _
                         "[TransactionAuthNo], " & _
                         "[TransactionTimestamp], " & _
                         "[TransactionReversed], " & _
                         "[TransactionReversal], " & _
                         "[TransactionReversalOf], " & _
                         "[TransactionAmountRounded] FROM [PosPaymentsTransaction]"

                For Each spParam In aspParams

                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The choice depends on the runtime type of Value, not on SqlDbType, so a
                    ' parameter declared as NVarChar whose Value is still Nothing or DBNull gets
                    ' '='.
                    If TypeOf spParam.Value Is String Then
                        lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If

                Next

                If lstConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstConditions.ToArray, " AND ")
                End If

                ' The command carries stTransaction, so the filtered read runs under that
                ' transaction's locks and isolation level.
                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60

                    ' Every parameter, whether it produced a LIKE or an '=' condition, is bound by
                    ' the same name.
                    cmdCommand.Parameters.AddRange(aspParams)

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        adpAdapter.Fill(dsDataSet, "PosPaymentsTransaction")
                    End Using
                End Using

            Catch exError As System.Threading.ThreadAbortException
                trcObject.Exception(exError)

                Throw

            Catch exError As Exception
                trcObject.Exception(exError)

                Throw New ApplicationException("clsDbPosPaymentsTransaction.Fill: Error retrieving data from table ""PosPaymentsTransaction"": " & exError.Message, exError)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same as the transactional FillLike, with the sort appended at the end of the statement.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)

        Using trcObject As New TraceObject

            Try

                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstConditions As New List(Of String)

                strSQL = "SELECT " & _
                         "[TransactionGuid], " & _
                         "[TransactionSaleID], " & _
                         "[TransactionPaymentID], " & _
                         "[TransactionAmount], " & _
                         "[TransactionAmount2], " & _
                         "[TransactonReceipt], " & _
                         "[TransactionRef], " & _
                         "[TransactionAuthNo], " & _
                         "[TransactionTimestamp], " & _
                         "[TransactionReversed], " & _
                         "[TransactionReversal], " & _
                         "[TransactionReversalOf], " & _
                         "[TransactionAmountRounded] FROM [PosPaymentsTransaction]"

                For Each spParam In aspParams

                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    If TypeOf spParam.Value Is String Then
                        lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spParam.ParameterName)
                    Else
                        lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                    End If

                Next

                If lstConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstConditions.ToArray, " AND ")
                End If

                ' When strOrderBy is empty or Nothing, (SELECT NULL) is used, so the statement
                ' always ends in a valid ORDER BY clause.
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)

                ' The transaction has to be set here, since the connection may hold a pending
                ' local transaction.
                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60

                    cmdCommand.Parameters.AddRange(aspParams)

                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        adpAdapter.Fill(dsDataSet, "PosPaymentsTransaction")
                    End Using
                End Using

            Catch exError As System.Threading.ThreadAbortException
                trcObject.Exception(exError)

                Throw

            Catch exError As Exception
                trcObject.Exception(exError)

                Throw New ApplicationException("clsDbPosPaymentsTransaction.Fill: Error retrieving data from table ""PosPaymentsTransaction"": " & exError.Message, exError)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs the key lookup inside stTransaction, so a row inserted or changed earlier in that
    ''' transaction is read in its current state.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidTransactionGuid As Guid)

        Using trcObject As New TraceObject

            Try

                Dim strSQL As String

                strSQL = "SELECT " & _
                         "[TransactionGuid], " & _
                         "[TransactionSaleID], " & _
                         "[TransactionPaymentID], " & _
                         "[TransactionAmount], " & _
                         "[TransactionAmount2], " & _
                         "[TransactonReceipt], " & _
                         "[TransactionRef], " & _
                         "[TransactionAuthNo], " & _
                         "[TransactionTimestamp], " & _
                         "[TransactionReversed], " & _
                         "[TransactionReversal], " & _
                         "[TransactionReversalOf], " & _
                         "[TransactionAmountRounded] FROM [PosPaymentsTransaction] WHERE [TransactionGuid] = @TransactionGuid"

                Using cmdCommand As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdCommand.CommandTimeout = 60

                    cmdCommand.Parameters.AddWithValue("@TransactionGuid", guidTransactionGuid)

                    ' Matching rows are appended to the PosPaymentsTransaction table, alongside
                    ' any rows the DataSet already holds.
                    Using adpAdapter As New SqlDataAdapter(cmdCommand)
                        adpAdapter.Fill(dsDataSet, "PosPaymentsTransaction")
                    End Using
                End Using

            Catch exError As System.Threading.ThreadAbortException
                trcObject.Exception(exError)

                Throw

            Catch exError As Exception
                trcObject.Exception(exError)

                Throw New ApplicationException("clsDbPosPaymentsTransaction.Fill: Error retrieving data from table ""PosPaymentsTransaction"": " & exError.Message, exError)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes the rows with the given TransactionGuid on a connection opened here from
    ''' g_strConnectionString. The delete therefore commits on its own and is not part of any
    ''' transaction a caller holds elsewhere. Zero matching rows is not an error.
    ''' </summary>
    Friend Shared Sub Delete(ByVal guidTransactionGuid As Guid)

        Using trcObject As New TraceObject

            Try

                Dim strSQL As String

                strSQL = "DELETE FROM [PosPaymentsTransaction] WHERE [TransactionGuid] = @TransactionGuid"

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' ExecuteNonQuery needs an open connection; unlike SqlDataAdapter.Fill, it
                    ' does not open one itself.
                    scConnection.Open()

                    Using cmdCommand As SqlClient.SqlCommand = scConnection.CreateCommand
                        cmdCommand.CommandText = strSQL
                        cmdCommand.CommandTimeout = 60

                        cmdCommand.Parameters.AddWithValue("@TransactionGuid", guidTransactionGuid)

                        ' The affected-row count is ignored, so callers cannot tell whether any
                        ' row was removed.
                        cmdCommand.ExecuteNonQuery()
                    End Using

                    ' The Using also closes the connection when an exception skips this line.
                    scConnection.Close()
                End Using

            Catch exError As System.Threading.ThreadAbortException
                trcObject.Exception(exError)

                Throw

            Catch exError As Exception
                trcObject.Exception(exError)

                Throw New ApplicationException("clsDbPosPaymentsTransaction.Delete: Error deleting data from table ""PosPaymentsTransaction"": " & exError.Message, exError)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes the rows that match every parameter by equality, on a connection opened here from
    ''' g_strConnectionString. With an empty ParamArray no WHERE is added and every row of the table
    ''' is deleted.
    ''' </summary>
    Friend Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)

        Using trcObject As New TraceObject

            Try

                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstConditions As New List(Of String)

                strSQL = "DELETE FROM [PosPaymentsTransaction]"

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)
                    ' The connection is opened before the parameter names are checked, so a name
                    ' without '@' throws while the connection is open; the Using still closes it.
                    scConnection.Open()

                    For Each spParam In aspParams

                        If spParam.ParameterName.StartsWith("@") = False Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                        End If

                        ' String values are compared with '=', not LIKE, so wildcard characters in
                        ' them are matched literally.
                        lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

                    Next

                    If lstConditions.Count > 0 Then
                        strSQL &= " WHERE " & Join(lstConditions.ToArray, " AND ")
                    End If

                    Using cmdCommand As SqlClient.SqlCommand = scConnection.CreateCommand
                        cmdCommand.CommandText = strSQL
                        cmdCommand.CommandTimeout = 60

                        ' The statement and the parameters run as a single command, so all
                        ' matching rows are removed by one DELETE.
                        cmdCommand.Parameters.AddRange(aspParams)

                        cmdCommand.ExecuteNonQuery()
                    End Using

                    scConnection.Close()
                End Using

            Catch exError As System.Threading.ThreadAbortException
                trcObject.Exception(exError)

                Throw

            Catch exError As Exception
                trcObject.Exception(exError)

                Throw New ApplicationException("clsDbPosPaymentsTransaction.Delete: Error deleting data from table ""PosPaymentsTransaction"": " & exError.Message, exError)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes by TransactionGuid on the caller's connection, which must already be open. No
    ''' transaction is attached, so if scConnection has a pending local transaction, SqlClient
    ''' refuses to execute the command.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal guidTransactionGuid As Guid)

        Using trcObject As New TraceObject

            Try

                Dim strSQL As String

                strSQL = "DELETE FROM [PosPaymentsTransaction] WHERE [TransactionGuid] = @TransactionGuid"

                Using cmdCommand As SqlCommand = scConnection.CreateCommand
                    cmdCommand.CommandText = strSQL
                    cmdCommand.CommandTimeout = 60

                    cmdCommand.Parameters.AddWithValue("@TransactionGuid", guidTransactionGuid)

                    ' This call neither opens nor closes scConnection; the caller keeps ownership
                    ' of the connection's lifetime.
                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch exError As System.Threading.ThreadAbortException
                trcObject.Exception(exError)

                Throw

            Catch exError As Exception
                trcObject.Exception(exError)

                Throw New ApplicationException("clsDbPosPaymentsTransaction.Delete: Error deleting data from table ""PosPaymentsTransaction"": " & exError.Message, exError)

            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs an equality-filtered delete on the caller's open connection, with no transaction.
    ''' Passing no parameters produces a DELETE without WHERE, which removes every row.
    ''' </summary>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal ParamArray aspParams() As SqlParameter)

        Using trcObject As New TraceObject

            Try

                Dim strSQL As String
                Dim spParam As SqlParameter
                Dim lstConditions As New List(Of String)

                strSQL = "DELETE FROM [PosPaymentsTransaction]"

                For Each spParam In aspParams

                    If spParam.ParameterName.StartsWith("@") = False Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    End If

                    ' The column comes from the parameter name with its '@' stripped, so
                    ' "@TransactionSaleID" deletes by [TransactionSaleID].
                    lstConditions.Add("[" & spParam.ParameterName.Trim(New Char() {"@"c}) & "] = " & spParam.ParameterName)

                Next

                If lstConditions.Count > 0 Then
                    strSQL &= " WHERE " & Join(lstConditions.ToArray, " AND ")
                End If

                Using cmdCommand As SqlCommand = scConnection.CreateCommand
                    cmdCommand.CommandText = strSQL
                    cmdCommand.CommandTimeout = 60

                    cmdCommand.Parameters.AddRange(aspParams)

                    ' The row count returned by ExecuteNonQuery is discarded; a failure raises a
                    ' SqlException, which the general Catch wraps as a Delete error.
                    cmdCommand.ExecuteNonQuery()
                End Using

            Catch exError As System.Threading.ThreadAbortException
                trcObject.Exception(exError)

                Throw

            Catch exError As Exception
                trcObject.Exception(exError)

                Throw New ApplicationException("clsDbPosPaymentsTransaction.Delete: Error deleting data from table ""PosPaymentsTransaction"": " & exError.Message, exError)

            End Try
        End Using
    End Sub

End Class

' Reads rows of the Transaction table into a DataSet and deletes rows from it, each method
' building its own SQL text and running it with a 60-second command timeout. The Fill family
' selects the same column list, optionally narrowed by conditions built from SqlParameter names
' (equality, or LIKE for strings in the FillLike variants), and the Sort variants append an ORDER
' BY. Delete overloads either open their own connection from modGlobals.g_strConnectionString or
' run on a connection, and optionally a transaction, supplied by the caller.
' LookupDataRowFromTable searches rows already loaded into memory instead of querying the
' database. Every method rethrows a thread abort unchanged and wraps any other failure in an
' ApplicationException that keeps the original as InnerException.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbTransaction

#Region " Generated Methods "
    ''' <summary>
    ''' Loads every row of Transaction, unfiltered and in no stated order; the command is enlisted
    ''' in stTransaction, so the read sees that transaction's uncommitted changes, and Nothing is
    ''' passed when the connection has no pending transaction.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
        ' The trace object's Using spans the whole body, so it is disposed whether the read
        ' succeeds or throws.
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    ' Raises the wait to 60 seconds from the 30-second SqlCommand default before
                    ' the query is abandoned.
                    scCommand.CommandTimeout = 60
                    Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        ' Rows are added to the DataSet table named Transaction, which the adapter
                        ' creates on first use; a second call adds to what that table already
                        ' holds rather than replacing it.
                        daAdapter.Fill(dsDataSet, "Transaction")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                ' A thread abort is traced and rethrown as is, so it is not wrapped into the
                ' ApplicationException of the next handler.
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                ' Any other failure becomes an ApplicationException naming the table, with the
                ' original exception kept as InnerException for callers that need the SQL error.
                Throw New ApplicationException("clsDbTransaction.Fill: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same read as the unfiltered Fill, but strOrderBy is inserted verbatim after ORDER BY, so it
    ''' must be a valid T-SQL ordering over the selected columns, for example
    ''' "[fldTransactionDateTime] DESC".
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction)
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                ' When strOrderBy is Nothing or empty the clause becomes ORDER BY (SELECT NULL),
                ' which keeps the statement valid while imposing no particular order.
                strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction] ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        daAdapter.Fill(dsDataSet, "Transaction")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransaction.Fill: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Selects rows matching every given parameter by equality; each parameter's name, less its
    ''' '@', must be a column of Transaction, and a call with no parameters resolves to the
    ''' unfiltered overload instead.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim asbConditions As New Generic.List(Of String)
                strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"
                ' Worked example: parameters @fldBatchID = 7 and @fldIsProcessed = False produce
                ' "... WHERE [fldBatchID] = @fldBatchID AND [fldIsProcessed] = @fldIsProcessed".
                For Each spCurrent As SqlParameter In aspParams
                    ' The name serves as both column and placeholder, so one without the '@'
                    ' prefix is refused before any SQL runs; that ApplicationException is caught
                    ' below and wrapped once more.
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    ' Trim strips '@' from both ends of the name, so "@fldBatchID" maps to the
                    ' column [fldBatchID].
                    asbConditions.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurrent.ParameterName)
                Next
                ' With an empty parameter array no WHERE is added and the whole table is read.
                If asbConditions.Count > 0 Then strSQL &= " WHERE " & Join(asbConditions.ToArray, " AND ")
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' A SqlParameter can belong to only one command's collection, so callers must
                    ' pass fresh parameter objects on each call; a DBNull value compares with =
                    ' and so matches no row, since = NULL is never true in SQL.
                    scCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        daAdapter.Fill(dsDataSet, "Transaction")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransaction.Fill: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Combines the equality filter with the ORDER BY handling of FillSort; the WHERE text is
    ''' appended first because SQL requires it before ORDER BY.
    ''' </summary>
    Friend Shared Sub FillSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim asbConditions As New Generic.List(Of String)
                strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"
                For Each spCurrent As SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    asbConditions.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurrent.ParameterName)
                Next
                If asbConditions.Count > 0 Then strSQL &= " WHERE " & Join(asbConditions.ToArray, " AND ")
                ' An empty strOrderBy again falls back to ORDER BY (SELECT NULL).
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        daAdapter.Fill(dsDataSet, "Transaction")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransaction.Fill: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    Friend Shared Sub FillLike(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim asbConditions As New Generic.List(Of String)
                strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"
                For Each spCurrent As SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    ' The choice rests on the runtime type of Value: numbers, dates and other
                    ' non-string values keep =, and a Nothing value is not a String, so it also
                    ' gets =.
                    If TypeOf spCurrent.Value Is String Then
                        asbConditions.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spCurrent.ParameterName)
                    Else
                        asbConditions.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurrent.ParameterName)
                    End If
                Next
                If asbConditions.Count > 0 Then strSQL &= " WHERE " & Join(asbConditions.ToArray, " AND ")
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        daAdapter.Fill(dsDataSet, "Transaction")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransaction.Fill: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Same filtering as FillLike, followed by the ORDER BY rules of FillSort, with an empty
    ''' strOrderBy giving no particular order.
    ''' </summary>
    Friend Shared Sub FillLikeSort(ByVal dsDataSet As DataSet, ByVal strOrderBy As String, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim asbConditions As New Generic.List(Of String)
                strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction]"
                For Each spCurrent As SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    If TypeOf spCurrent.Value Is String Then
                        asbConditions.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] LIKE " & spCurrent.ParameterName)
                    Else
                        asbConditions.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurrent.ParameterName)
                    End If
                Next
                If asbConditions.Count > 0 Then strSQL &= " WHERE " & Join(asbConditions.ToArray, " AND ")
                strSQL &= " ORDER BY " & If(String.IsNullOrEmpty(strOrderBy), "(SELECT NULL)", strOrderBy)
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    ' As in the other filtered reads, each SqlParameter object is attached here
                    ' and so cannot be reused in another call.
                    scCommand.Parameters.AddRange(aspParams)
                    Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        daAdapter.Fill(dsDataSet, "Transaction")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransaction.Fill: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Reads the rows whose fldTransactionID equals the given value; AddWithValue infers a bigint
    ''' parameter from the Int64 argument.
    ''' </summary>
    Friend Shared Sub Fill(ByVal dsDataSet As DataSet, ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldTransactionID As Int64)
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                strSQL = "SELECT [fldTransactionID], [fldProductCode], [fldGradeCode], [fldTransactionFresh], [fldPackageCode], [fldTransactionDateTime], [fldTransactionExpiryOffset], [fldTransactionExpiryDate], [fldTransactionPieces], [fldTransactionNetWeight], [fldTransactionExport], [fldOperatorCode], [fldTransactionCarton], [fldProductEAN], [fldTransactionStateID], [fldTransactionSold], [fldTransactionPC], [fldBatchID], [fldTrasnactionMark], [fldTrasnactionNote], [fldTransactionSupplier], [fldTransactionPrice], [fldTransactionCustomer], [fldTransactionTareWeight], [fldExternalSerial], [fldIsProcessed], [fldTransactionActualWeight] FROM [Transaction] WHERE [fldTransactionID] = @fldTransactionID"
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)
                    Using daAdapter As New SqlClient.SqlDataAdapter(scCommand)
                        daAdapter.Fill(dsDataSet, "Transaction")
                    End Using
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransaction.Fill: Error retrieving data from table ""Transaction"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes by fldTransactionID on a connection of its own, opened from
    ''' modGlobals.g_strConnectionString and given no SqlTransaction, so the delete is not part of
    ''' any caller's SqlTransaction and cannot be rolled back with it.
    ''' </summary>
    Friend Overloads Shared Sub Delete(ByVal lngfldTransactionID As Int64)
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "DELETE FROM [Transaction] WHERE [fldTransactionID] = @fldTransactionID"
                Using scConnection As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
                    scConnection.Open()
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)
                        ' The affected-row count is discarded, so deleting an ID that does not
                        ' exist completes without error.
                        scCommand.ExecuteNonQuery()
                    End Using
                    ' The Using also closes the connection on Dispose, including when
                    ' ExecuteNonQuery throws.
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransaction.Delete: Error deleting data from table ""Transaction"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes every row matching all parameters by equality on its own connection; called with no
    ''' parameters it builds no WHERE and removes every row in Transaction.
    ''' </summary>
    Friend Overloads Shared Sub Delete(ByVal ParamArray aspParams() As SqlParameter)
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim asbConditions As New Generic.List(Of String)
                strSQL = "DELETE FROM [Transaction]"
                Using scConnection As New SqlClient.SqlConnection(modGlobals.g_strConnectionString)
                    ' The connection is opened before the parameter names are checked; if a name
                    ' is refused, the Using still closes it as the exception leaves.
                    scConnection.Open()
                    For Each spCurrent As SqlParameter In aspParams
                        If Not spCurrent.ParameterName.StartsWith("@") Then
                            Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                        End If
                        ' Same mapping as the filtered reads: "@fldBatchID" becomes "[fldBatchID]
                        ' = @fldBatchID".
                        asbConditions.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurrent.ParameterName)
                    Next
                    If asbConditions.Count > 0 Then strSQL &= " WHERE " & Join(asbConditions.ToArray, " AND ")
                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                        scCommand.CommandTimeout = 60
                        scCommand.Parameters.AddRange(aspParams)
                        scCommand.ExecuteNonQuery()
                    End Using
                    scConnection.Close()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransaction.Delete: Error deleting data from table ""Transaction"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Runs on the caller's connection, which must already be open because ExecuteNonQuery does not
    ''' open it; no transaction is set on the command, so if that connection has a pending local
    ''' transaction SqlClient refuses to execute and the overload taking stTransaction is needed.
    ''' </summary>
    Friend Overloads Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal lngfldTransactionID As Int64)
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "DELETE FROM [Transaction] WHERE [fldTransactionID] = @fldTransactionID"
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)
                    ' As with the other key deletes, a missing ID simply affects no rows.
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransaction.Delete: Error deleting data from table ""Transaction"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Parameter-filtered delete on the caller's open connection, with the same rule that no
    ''' parameters means every row is removed.
    ''' </summary>
    Friend Overloads Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal ParamArray aspParams() As SqlParameter)
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim asbConditions As New Generic.List(Of String)
                strSQL = "DELETE FROM [Transaction]"
                For Each spCurrent As SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    asbConditions.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurrent.ParameterName)
                Next
                ' Conditions are joined with AND, so a row must match all parameters to be
                ' deleted.
                If asbConditions.Count > 0 Then strSQL &= " WHERE " & Join(asbConditions.ToArray, " AND ")
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransaction.Delete: Error deleting data from table ""Transaction"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Deletes by key inside the caller's transaction, so the removal becomes permanent only when
    ''' the caller commits and is undone if it rolls back.
    ''' </summary>
    Friend Overloads Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal lngfldTransactionID As Int64)
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "DELETE FROM [Transaction] WHERE [fldTransactionID] = @fldTransactionID"
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransaction.Delete: Error deleting data from table ""Transaction"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Parameter-filtered delete inside the caller's transaction; an empty parameter array removes
    ''' every row, still subject to that transaction's commit or rollback.
    ''' </summary>
    Friend Overloads Shared Sub Delete(ByVal scConnection As SqlClient.SqlConnection, ByVal stTransaction As SqlClient.SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using objTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String
                Dim asbConditions As New Generic.List(Of String)
                strSQL = "DELETE FROM [Transaction]"
                For Each spCurrent As SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then
                        Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    End If
                    asbConditions.Add("[" & spCurrent.ParameterName.Trim(New Char() {"@"c}) & "] = " & spCurrent.ParameterName)
                Next
                If asbConditions.Count > 0 Then strSQL &= " WHERE " & Join(asbConditions.ToArray, " AND ")
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)
                    scCommand.CommandTimeout = 60
                    scCommand.Parameters.AddRange(aspParams)
                    scCommand.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                objTrace.Exception(ex)
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransaction.Delete: Error deleting data from table ""Transaction"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Finds the first row of an in-memory table matching all parameters without touching the
    ''' database; values are written into a DataTable.Select filter expression rather than bound, so
    ''' each type needs its own literal format.
    ''' </summary>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDbTransaction.clsDtTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbTransaction.clsDrTransaction
        Using objTrace As New modPerformance.TraceObject
            ' Declared outside the Try, but filled and used only within it.
            Dim asbConditions As New Generic.List(Of String)
            Try
                For Each spCurrent As SqlParameter In aspParams
                    If Not spCurrent.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spCurrent.ParameterName)
                    ' String is tested before the numeric branch, so a text value such as "12" is
                    ' compared as the quoted string '12', not as a number.
                    If TypeOf spCurrent.Value Is String Then
                        ' Single quotes are doubled for the filter syntax, so AB'C is written as
                        ' 'AB''C'; Substring(1) removes only the first character, unlike the Trim
                        ' used when building SQL.
                        asbConditions.Add(spCurrent.ParameterName.Substring(1) & " = '" & CStr(spCurrent.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spCurrent.Value Is Boolean Then
                        ' Concatenating a Boolean writes True or False, which the filter syntax
                        ' reads as boolean literals.
                        asbConditions.Add(spCurrent.ParameterName.Substring(1) & " = " & CBool(spCurrent.Value))
                    ElseIf TypeOf spCurrent.Value Is Date Then
                        ' The invariant format puts month before day, as the #...# literal
                        ' expects. Fractional seconds are kept, so a stored value with
                        ' milliseconds compares equal.
                        asbConditions.Add(String.Format(Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spCurrent.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spCurrent.Value))
                    ElseIf IsNumeric(spCurrent.Value) Then
                        ' Invariant formatting keeps a decimal point whatever the thread culture:
                        ' 2.5 is written as 2.5, never 2,5.
                        asbConditions.Add(String.Format(Globalization.CultureInfo.InvariantCulture.NumberFormat, spCurrent.ParameterName.Substring(1) & " = {0}", spCurrent.Value))
                    ElseIf TypeOf spCurrent.Value Is Guid Then
                        ' The Guid is written as its hyphenated text between single quotes.
                        asbConditions.Add(spCurrent.ParameterName.Substring(1) & " = '" & spCurrent.Value.ToString() & "'")
                    Else
                        ' Any value type not matched above is refused, and the message names that
                        ' type and the field.
                        Throw New ApplicationException("Cannot select by data type '" & spCurrent.Value.GetType.ToString & "' on field [" & spCurrent.ParameterName.Substring(1) & "]")
                    End If
                Next
                ' With no parameters the joined filter is empty and Select returns every row, so
                ' the first row of the table comes back.
                Dim adrResults() As clsDrTransaction = dtTable.Select(String.Join(" AND ", asbConditions.ToArray))
                ' Only the first match is returned and any further matches are ignored; Nothing
                ' means no row matched.
                If adrResults Is Nothing OrElse adrResults.Length = 0 Then
                    Return Nothing
                Else
                    Return adrResults(0)
                End If
            Catch ex As Threading.ThreadAbortException
                ' Unlike the other methods, a thread abort here is rethrown without being passed
                ' to the trace object.
                Throw
            Catch ex As Exception
                objTrace.Exception(ex)
                Throw New ApplicationException("clsDbTransaction.LookupDataRowFromTable: Error filtering data in table ""Transaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

#End Region

End Class

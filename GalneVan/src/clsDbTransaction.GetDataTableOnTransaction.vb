' Reads rows of the Transaction table into typed table or data set objects, always through the
' caller's connection and transaction. Every method builds the same 27-column SELECT and may add a
' filter: a WHERE clause built from SqlParameter names (equality, or LIKE for string values in the
' Like variants), or a fixed key on fldTransactionID. The Sort variants then add an ORDER BY that
' ValidateOrderBy rebuilds from a fixed column list. The query runs through a SqlDataAdapter with
' a 60-second timeout. Failures are traced and rethrown as an ApplicationException wrapping the
' original, except a thread abort, which is traced and rethrown unchanged. Nothing here opens,
' commits, rolls back or closes anything, so the caller must supply an open connection and a
' transaction that belongs to it, or Nothing.
#If Not WINDEV Then
Option Strict On
#End If

Imports System.Data.SqlClient


Partial Public NotInheritable Class clsDbTransaction
   ''' <summary>
   ''' Returns every row of the table with no filter and no ORDER BY, so row order is whatever the
   ''' server produces. An empty table yields an empty clsDtTransaction rather than Nothing, because
   ''' the object is created before Fill runs.
   ''' </summary>
   Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, _
                                       ByVal stTransaction As SqlTransaction) As clsDtTransaction
      ' The trace object spans the whole call, and the Using block disposes it on both the normal
      ' return and the rethrow paths. Each Catch below reports the exception to it before
      ' rethrowing.
      Using trTrace As New modPerformance.TraceObject
         Try

            ' The column list and its order set the columns that Fill maps into the returned
            ' table. The same 27 names must stay in step with the whitelist in ValidateOrderBy, or
            ' a valid sort column would be rejected.
            Dim strSelect As String = "SELECT [fldTransactionID], " & _
                                             "[fldProductCode], " & _
                                             "[fldGradeCode], " & _
                                             "[fldTransactionFresh], " & _
                                             "[fldPackageCode], " & _
                                             "[fldTransactionDateTime], " & _
                                             "[fldTransactionExpiryOffset], " & _
                                             "[fldTransactionExpiryDate], " & _
                                             "[fldTransactionPieces], " & _
                                             "[fldTransactionNetWeight], " & _
                                             "[fldTransactionExport], " & _
                                             "[fldOperatorCode], " & _
                                             "[fldTransactionCarton], " & _
                                             "[fldProductEAN], " & _
                                             "[fldTransactionStateID], " & _
                                             "[fldTransactionSold], " & _
                                             "[fldTransactionPC], " & _
                                             "[fldBatchID], " & _
                                             "[fldTrasnactionMark], " & _
                                             "[fldTrasnactionNote], " & _
                                             "[fldTransactionSupplier], " & _
                                             "[fldTransactionPrice], " & _
                                             "[fldTransactionCustomer], " & _
                                             "[fldTransactionTareWeight], " & _
                                             "[fldExternalSerial], " & _
                                             "[fldIsProcessed], " & _
                                             "[fldTransactionActualWeight] " & _
                                       "FROM [Transaction]"

            ' The command carries the caller's transaction. While the connection has a pending
            ' local transaction, SqlClient refuses to run a command that does not carry it. A
            ' transaction from a different connection is also refused.
            Using cmSELECT As New SqlCommand(strSelect, scConnection, stTransaction)
               ' CommandTimeout is in seconds, so the query may run for up to a minute, instead of
               ' the 30-second SqlCommand default, before SqlClient gives up with a timeout error.
               cmSELECT.CommandTimeout = 60

               Using daAdapter As New SqlDataAdapter(cmSELECT)
                  ' The function's return variable is created here and filled in place, so the
                  ' same object is the result. If Fill throws, the exception leaves the function
                  ' and the partly filled object is never returned.
                  GetDataTable = New clsDtTransaction

                  ' Fill opens the connection only if it is closed and then closes it again
                  ' afterwards. When a transaction is in use the connection is already open, so it
                  ' stays open for the caller's later work.
                  daAdapter.Fill(GetDataTable)
               End Using
            End Using
         Catch thrdEx As Threading.ThreadAbortException
            ' Catching the abort separately keeps it from reaching the general handler below,
            ' where it would be wrapped. A bare Throw rethrows it with its type and stack intact.
            trTrace.Exception(thrdEx)
            Throw
         Catch excError As Exception
            trTrace.Exception(excError)
            ' The wrapper's message joins fixed context text with the original message, and the
            ' original exception is kept as InnerException, so a SqlException's number and details
            ' stay reachable for callers.
            Throw New ApplicationException("clsDbTransaction.GetDataTable: Error retrieving data from table ""Transaction"": " & excError.Message, excError)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Same query as the unfiltered table read plus an ORDER BY built from strOrderBy. The sort text
   ''' is checked while the SQL string is being built, so a bad column or direction fails before the
   ''' server is contacted. ValidateOrderBy's ArgumentException is raised inside the Try and reaches
   ''' the caller wrapped in an ApplicationException.
   ''' </summary>
   Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
                                           ByVal scConnection As SqlConnection, _
                                           ByVal stTransaction As SqlTransaction) As clsDtTransaction
      Using trTrace As New modPerformance.TraceObject
         Try

            ' Example: strOrderBy "fldbatchid desc" ends the statement with "FROM [Transaction]
            ' ORDER BY [fldBatchID] DESC". The trailing space after [Transaction] keeps the two
            ' clauses apart.
            Dim strSelect As String = "SELECT [fldTransactionID], " & _
                                             "[fldProductCode], " & _
                                             "[fldGradeCode], " & _
                                             "[fldTransactionFresh], " & _
                                             "[fldPackageCode], " & _
                                             "[fldTransactionDateTime], " & _
                                             "[fldTransactionExpiryOffset], " & _
                                             "[fldTransactionExpiryDate], " & _
                                             "[fldTransactionPieces], " & _
                                             "[fldTransactionNetWeight], " & _
                                             "[fldTransactionExport], " & _
                                             "[fldOperatorCode], " & _
                                             "[fldTransactionCarton], " & _
                                             "[fldProductEAN], " & _
                                             "[fldTransactionStateID], " & _
                                             "[fldTransactionSold], " & _
                                             "[fldTransactionPC], " & _
                                             "[fldBatchID], " & _
                                             "[fldTrasnactionMark], " & _
                                             "[fldTrasnactionNote], " & _
                                             "[fldTransactionSupplier], " & _
                                             "[fldTransactionPrice], " & _
                                             "[fldTransactionCustomer], " & _
                                             "[fldTransactionTareWeight], " & _
                                             "[fldExternalSerial], " & _
                                             "[fldIsProcessed], " & _
                                             "[fldTransactionActualWeight] " & _
                                       "FROM [Transaction] " & _
                                       "ORDER BY " & ValidateOrderBy(strOrderBy)

            ' Only the rebuilt ORDER BY text, not the caller's string, reaches this command, and
            ' there are no parameters to add.
            Using cmSELECT As New SqlCommand(strSelect, scConnection, stTransaction)
               cmSELECT.CommandTimeout = 60

               Using daAdapter As New SqlDataAdapter(cmSELECT)
                  GetDataTableSort = New clsDtTransaction

                  ' With no WHERE clause, the whole table is read, ordered on the server before
                  ' the rows are added to the returned table.
                  daAdapter.Fill(GetDataTableSort)
               End Using
            End Using
         Catch thrdEx As Threading.ThreadAbortException
            trTrace.Exception(thrdEx)
            Throw
         Catch excError As Exception
            trTrace.Exception(excError)
            Throw New ApplicationException("clsDbTransaction.GetDataTable: Error retrieving data from table ""Transaction"": " & excError.Message, excError)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Filters on any number of columns, one per SqlParameter, combined with AND and tested for
   ''' equality. Calling it with no parameters gives an empty array, so no WHERE clause is added and
   ''' every row comes back.
   ''' </summary>
   Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, _
                                       ByVal stTransaction As SqlTransaction, _
                                       ByVal ParamArray aspParams() As SqlParameter) As clsDtTransaction
      Using trTrace As New modPerformance.TraceObject
         Try

            ' Holds one condition string per parameter, in the order the caller passed them.
            Dim lstWhere As New List(Of String)

            Dim strSelect As String = "SELECT [fldTransactionID], " & _
                                             "[fldProductCode], " & _
                                             "[fldGradeCode], " & _
                                             "[fldTransactionFresh], " & _
                                             "[fldPackageCode], " & _
                                             "[fldTransactionDateTime], " & _
                                             "[fldTransactionExpiryOffset], " & _
                                             "[fldTransactionExpiryDate], " & _
                                             "[fldTransactionPieces], " & _
                                             "[fldTransactionNetWeight], " & _
                                             "[fldTransactionExport], " & _
                                             "[fldOperatorCode], " & _
                                             "[fldTransactionCarton], " & _
                                             "[fldProductEAN], " & _
                                             "[fldTransactionStateID], " & _
                                             "[fldTransactionSold], " & _
                                             "[fldTransactionPC], " & _
                                             "[fldBatchID], " & _
                                             "[fldTrasnactionMark], " & _
                                             "[fldTrasnactionNote], " & _
                                             "[fldTransactionSupplier], " & _
                                             "[fldTransactionPrice], " & _
                                             "[fldTransactionCustomer], " & _
                                             "[fldTransactionTareWeight], " & _
                                             "[fldExternalSerial], " & _
                                             "[fldIsProcessed], " & _
                                             "[fldTransactionActualWeight] " & _
                                       "FROM [Transaction]"

            ' Each parameter name does two jobs: it is the placeholder in the SQL and, without its
            ' "@", the bracketed column name being tested.
            For Each spParam As SqlParameter In aspParams
               ' A name without the leading "@" could not serve as a placeholder, so it is
               ' rejected before any SQL runs. The rejection is thrown inside the Try and reaches
               ' the caller wrapped like any other failure.
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' Trim strips "@" from both ends of the name. Example: "@fldOperatorCode" becomes
               ' the condition "[fldOperatorCode] = @fldOperatorCode".
               lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next

            ' Skips the WHERE keyword entirely when there are no conditions, because " WHERE "
            ' followed by nothing is invalid SQL.
            If lstWhere.Count > 0 Then
               ' Example: parameters @fldProductCode and @fldGradeCode give " WHERE
               ' [fldProductCode] = @fldProductCode AND [fldGradeCode] = @fldGradeCode".
               strSelect &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            Using cmSELECT As New SqlCommand(strSelect, scConnection, stTransaction)
               cmSELECT.CommandTimeout = 60

               ' Attaches the caller's own parameter objects, whose names match the placeholders
               ' written into the WHERE clause. Their values and types are exactly as the caller
               ' set them.
               cmSELECT.Parameters.AddRange(aspParams)

               Using daAdapter As New SqlDataAdapter(cmSELECT)
                  GetDataTable = New clsDtTransaction

                  daAdapter.Fill(GetDataTable)
               End Using
            End Using
         Catch thrdEx As Threading.ThreadAbortException
            trTrace.Exception(thrdEx)
            Throw
         Catch excError As Exception
            trTrace.Exception(excError)
            Throw New ApplicationException("clsDbTransaction.GetDataTable: Error retrieving data from table ""Transaction"": " & excError.Message, excError)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Combines the equality filter of the parameter overload with a validated ORDER BY. Either part
   ''' may be empty on its own, except that strOrderBy must name at least one column.
   ''' </summary>
   Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
                                           ByVal scConnection As SqlConnection, _
                                           ByVal stTransaction As SqlTransaction, _
                                           ByVal ParamArray aspParams() As SqlParameter) As clsDtTransaction
      Using trTrace As New modPerformance.TraceObject
         Try

            ' Conditions are gathered first, so that the WHERE clause can be added before the
            ' ORDER BY.
            Dim lstWhere As New List(Of String)

            Dim strSelect As String = "SELECT [fldTransactionID], " & _
                                             "[fldProductCode], " & _
                                             "[fldGradeCode], " & _
                                             "[fldTransactionFresh], " & _
                                             "[fldPackageCode], " & _
                                             "[fldTransactionDateTime], " & _
                                             "[fldTransactionExpiryOffset], " & _
                                             "[fldTransactionExpiryDate], " & _
                                             "[fldTransactionPieces], " & _
                                             "[fldTransactionNetWeight], " & _
                                             "[fldTransactionExport], " & _
                                             "[fldOperatorCode], " & _
                                             "[fldTransactionCarton], " & _
                                             "[fldProductEAN], " & _
                                             "[fldTransactionStateID], " & _
                                             "[fldTransactionSold], " & _
                                             "[fldTransactionPC], " & _
                                             "[fldBatchID], " & _
                                             "[fldTrasnactionMark], " & _
                                             "[fldTrasnactionNote], " & _
                                             "[fldTransactionSupplier], " & _
                                             "[fldTransactionPrice], " & _
                                             "[fldTransactionCustomer], " & _
                                             "[fldTransactionTareWeight], " & _
                                             "[fldExternalSerial], " & _
                                             "[fldIsProcessed], " & _
                                             "[fldTransactionActualWeight] " & _
                                       "FROM [Transaction]"

            For Each spParam As SqlParameter In aspParams
               ' As in the unsorted overload, a missing "@" fails the whole call before the sort
               ' text is even checked.
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next

            ' With no parameters, the statement goes straight from the FROM clause to ORDER BY,
            ' which is still valid SQL.
            If lstWhere.Count > 0 Then
               strSelect &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            ' Appended after the WHERE clause because SQL requires ORDER BY to follow it. Example:
            ' one parameter @fldBatchID and sort "fldTransactionDateTime" give "... WHERE
            ' [fldBatchID] = @fldBatchID ORDER BY [fldTransactionDateTime]".
            strSelect &= " ORDER BY " & ValidateOrderBy(strOrderBy)

            Using cmSELECT As New SqlCommand(strSelect, scConnection, stTransaction)
               cmSELECT.CommandTimeout = 60

               ' Parameters are added after the full text is built. The order of the two steps
               ' does not matter, but every placeholder in the text must have a matching parameter
               ' here.
               cmSELECT.Parameters.AddRange(aspParams)

               Using daAdapter As New SqlDataAdapter(cmSELECT)
                  GetDataTableSort = New clsDtTransaction

                  daAdapter.Fill(GetDataTableSort)
               End Using
            End Using
         Catch thrdEx As Threading.ThreadAbortException
            trTrace.Exception(thrdEx)
            Throw
         Catch excError As Exception
            trTrace.Exception(excError)
            Throw New ApplicationException("clsDbTransaction.GetDataTable: Error retrieving data from table ""Transaction"": " & excError.Message, excError)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Like the parameter overload, except that a parameter whose Value is a String is tested with
   ''' LIKE instead of "=". No wildcards are added, so the caller puts "%" or "_" into the value
   ''' itself. A string with no wildcard then matches only the exact text, according to the column's
   ''' collation.
   ''' </summary>
   Friend Shared Function GetDataTableLike(ByVal scConnection As SqlConnection, _
                                           ByVal stTransaction As SqlTransaction, _
                                           ByVal ParamArray aspParams() As SqlParameter) As clsDtTransaction
      Using trTrace As New modPerformance.TraceObject
         Try

            Dim lstWhere As New List(Of String)

            Dim strSelect As String = "SELECT [fldTransactionID], " & _
                                             "[fldProductCode], " & _
                                             "[fldGradeCode], " & _
                                             "[fldTransactionFresh], " & _
                                             "[fldPackageCode], " & _
                                             "[fldTransactionDateTime], " & _
                                             "[fldTransactionExpiryOffset], " & _
                                             "[fldTransactionExpiryDate], " & _
                                             "[fldTransactionPieces], " & _
                                             "[fldTransactionNetWeight], " & _
                                             "[fldTransactionExport], " & _
                                             "[fldOperatorCode], " & _
                                             "[fldTransactionCarton], " & _
                                             "[fldProductEAN], " & _
                                             "[fldTransactionStateID], " & _
                                             "[fldTransactionSold], " & _
                                             "[fldTransactionPC], " & _
                                             "[fldBatchID], " & _
                                             "[fldTrasnactionMark], " & _
                                             "[fldTrasnactionNote], " & _
                                             "[fldTransactionSupplier], " & _
                                             "[fldTransactionPrice], " & _
                                             "[fldTransactionCustomer], " & _
                                             "[fldTransactionTareWeight], " & _
                                             "[fldExternalSerial], " & _
                                             "[fldIsProcessed], " & _
                                             "[fldTransactionActualWeight] " & _
                                       "FROM [Transaction]"

            ' Conditions are chosen per parameter, so one call can mix pattern tests on text
            ' columns with equality tests on numeric or date columns.
            For Each spParam As SqlParameter In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' The test looks at the runtime type of Value, not at the parameter's DbType. A
               ' value of Nothing, DBNull or any non-string type falls to the equality branch.
               If TypeOf spParam.Value Is String Then
                  ' Example: "@fldProductCode" with Value "AB%" gives "[fldProductCode] LIKE
                  ' @fldProductCode", which matches product codes beginning with AB.
                  lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
               Else
                  ' Non-string values keep the plain equality form used by the non-Like overloads.
                  lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
               End If
            Next

            If lstWhere.Count > 0 Then
               strSelect &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            Using cmSELECT As New SqlCommand(strSelect, scConnection, stTransaction)
               cmSELECT.CommandTimeout = 60

               ' The same parameter objects supply the values for both the LIKE and the "="
               ' conditions. The pattern text goes to the server as a parameter value, not as part
               ' of the SQL.
               cmSELECT.Parameters.AddRange(aspParams)

               Using daAdapter As New SqlDataAdapter(cmSELECT)
                  GetDataTableLike = New clsDtTransaction

                  daAdapter.Fill(GetDataTableLike)
               End Using
            End Using
         Catch thrdEx As Threading.ThreadAbortException
            trTrace.Exception(thrdEx)
            Throw
         Catch excError As Exception
            trTrace.Exception(excError)
            Throw New ApplicationException("clsDbTransaction.GetDataTable: Error retrieving data from table ""Transaction"": " & excError.Message, excError)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Pattern filtering as in the Like overload, followed by a validated ORDER BY. It is the most
   ''' general of the table readers: each of the others gives the same SQL as this one with fewer
   ''' parts filled in.
   ''' </summary>
   Friend Shared Function GetDataTableLikeSort(ByVal strOrderBy As String, _
                                               ByVal scConnection As SqlConnection, _
                                               ByVal stTransaction As SqlTransaction, _
                                               ByVal ParamArray aspParams() As SqlParameter) As clsDtTransaction
      Using trTrace As New modPerformance.TraceObject
         Try

            Dim lstWhere As New List(Of String)

            Dim strSelect As String = "SELECT [fldTransactionID], " & _
                                             "[fldProductCode], " & _
                                             "[fldGradeCode], " & _
                                             "[fldTransactionFresh], " & _
                                             "[fldPackageCode], " & _
                                             "[fldTransactionDateTime], " & _
                                             "[fldTransactionExpiryOffset], " & _
                                             "[fldTransactionExpiryDate], " & _
                                             "[fldTransactionPieces], " & _
                                             "[fldTransactionNetWeight], " & _
                                             "[fldTransactionExport], " & _
                                             "[fldOperatorCode], " & _
                                             "[fldTransactionCarton], " & _
                                             "[fldProductEAN], " & _
                                             "[fldTransactionStateID], " & _
                                             "[fldTransactionSold], " & _
                                             "[fldTransactionPC], " & _
                                             "[fldBatchID], " & _
                                             "[fldTrasnactionMark], " & _
                                             "[fldTrasnactionNote], " & _
                                             "[fldTransactionSupplier], " & _
                                             "[fldTransactionPrice], " & _
                                             "[fldTransactionCustomer], " & _
                                             "[fldTransactionTareWeight], " & _
                                             "[fldExternalSerial], " & _
                                             "[fldIsProcessed], " & _
                                             "[fldTransactionActualWeight] " & _
                                       "FROM [Transaction]"

            For Each spParam As SqlParameter In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               ' The same per-value choice as in the unsorted Like overload: only String values
               ' get LIKE.
               If TypeOf spParam.Value Is String Then
                  lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] LIKE " & spParam.ParameterName)
               Else
                  lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
               End If
            Next

            If lstWhere.Count > 0 Then
               strSelect &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            ' The sort goes last, after any WHERE clause, exactly as in the other sorted filter
            ' overload.
            strSelect &= " ORDER BY " & ValidateOrderBy(strOrderBy)

            Using cmSELECT As New SqlCommand(strSelect, scConnection, stTransaction)
               cmSELECT.CommandTimeout = 60

               cmSELECT.Parameters.AddRange(aspParams)

               Using daAdapter As New SqlDataAdapter(cmSELECT)
                  GetDataTableLikeSort = New clsDtTransaction

                  ' Fill adds the rows in the order the server returns them, so the ORDER BY
                  ' carries through to the returned table.
                  daAdapter.Fill(GetDataTableLikeSort)
               End Using
            End Using
         Catch thrdEx As Threading.ThreadAbortException
            trTrace.Exception(thrdEx)
            Throw
         Catch excError As Exception
            trTrace.Exception(excError)
            Throw New ApplicationException("clsDbTransaction.GetDataTable: Error retrieving data from table ""Transaction"": " & excError.Message, excError)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Reads the rows whose fldTransactionID equals the given key. An ID that does not exist gives
   ''' an empty table, not an error, so callers check the row count rather than catching an
   ''' exception.
   ''' </summary>
   Friend Shared Function GetDataTable(ByVal scConnection As SqlConnection, _
                                       ByVal stTransaction As SqlTransaction, _
                                       ByVal lngfldTransactionID As Int64) As clsDtTransaction
      Using trTrace As New modPerformance.TraceObject
         Try

            ' The key condition is fixed text, so no parameter-name checks are needed in this
            ' overload.
            Dim strSelect As String = "SELECT [fldTransactionID], " & _
                                             "[fldProductCode], " & _
                                             "[fldGradeCode], " & _
                                             "[fldTransactionFresh], " & _
                                             "[fldPackageCode], " & _
                                             "[fldTransactionDateTime], " & _
                                             "[fldTransactionExpiryOffset], " & _
                                             "[fldTransactionExpiryDate], " & _
                                             "[fldTransactionPieces], " & _
                                             "[fldTransactionNetWeight], " & _
                                             "[fldTransactionExport], " & _
                                             "[fldOperatorCode], " & _
                                             "[fldTransactionCarton], " & _
                                             "[fldProductEAN], " & _
                                             "[fldTransactionStateID], " & _
                                             "[fldTransactionSold], " & _
                                             "[fldTransactionPC], " & _
                                             "[fldBatchID], " & _
                                             "[fldTrasnactionMark], " & _
                                             "[fldTrasnactionNote], " & _
                                             "[fldTransactionSupplier], " & _
                                             "[fldTransactionPrice], " & _
                                             "[fldTransactionCustomer], " & _
                                             "[fldTransactionTareWeight], " & _
                                             "[fldExternalSerial], " & _
                                             "[fldIsProcessed], " & _
                                             "[fldTransactionActualWeight] " & _
                                       "FROM [Transaction] " & _
                                       "WHERE [fldTransactionID] = @fldTransactionID"

            Using cmSELECT As New SqlCommand(strSelect, scConnection, stTransaction)
               cmSELECT.CommandTimeout = 60

               ' AddWithValue infers the SQL type from the argument, and an Int64 maps to bigint,
               ' matching the "@fldTransactionID" placeholder in the WHERE clause.
               cmSELECT.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)

               Using daAdapter As New SqlDataAdapter(cmSELECT)
                  GetDataTable = New clsDtTransaction

                  daAdapter.Fill(GetDataTable)
               End Using
            End Using
         Catch thrdEx As Threading.ThreadAbortException
            trTrace.Exception(thrdEx)
            Throw
         Catch excError As Exception
            trTrace.Exception(excError)
            Throw New ApplicationException("clsDbTransaction.GetDataTable: Error retrieving data from table ""Transaction"": " & excError.Message, excError)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Key lookup plus a validated ORDER BY. The sort only affects order among the rows that share
   ''' the given fldTransactionID.
   ''' </summary>
   Friend Shared Function GetDataTableSort(ByVal strOrderBy As String, _
                                           ByVal scConnection As SqlConnection, _
                                           ByVal stTransaction As SqlTransaction, _
                                           ByVal lngfldTransactionID As Int64) As clsDtTransaction
      Using trTrace As New modPerformance.TraceObject
         Try

            ' Here the ORDER BY follows the key condition on the same string, so the sort text is
            ' validated while the SQL string is built, before the command is created.
            Dim strSelect As String = "SELECT [fldTransactionID], " & _
                                             "[fldProductCode], " & _
                                             "[fldGradeCode], " & _
                                             "[fldTransactionFresh], " & _
                                             "[fldPackageCode], " & _
                                             "[fldTransactionDateTime], " & _
                                             "[fldTransactionExpiryOffset], " & _
                                             "[fldTransactionExpiryDate], " & _
                                             "[fldTransactionPieces], " & _
                                             "[fldTransactionNetWeight], " & _
                                             "[fldTransactionExport], " & _
                                             "[fldOperatorCode], " & _
                                             "[fldTransactionCarton], " & _
                                             "[fldProductEAN], " & _
                                             "[fldTransactionStateID], " & _
                                             "[fldTransactionSold], " & _
                                             "[fldTransactionPC], " & _
                                             "[fldBatchID], " & _
                                             "[fldTrasnactionMark], " & _
                                             "[fldTrasnactionNote], " & _
                                             "[fldTransactionSupplier], " & _
                                             "[fldTransactionPrice], " & _
                                             "[fldTransactionCustomer], " & _
                                             "[fldTransactionTareWeight], " & _
                                             "[fldExternalSerial], " & _
                                             "[fldIsProcessed], " & _
                                             "[fldTransactionActualWeight] " & _
                                       "FROM [Transaction] " & _
                                       "WHERE [fldTransactionID] = @fldTransactionID ORDER BY " & ValidateOrderBy(strOrderBy)

            Using cmSELECT As New SqlCommand(strSelect, scConnection, stTransaction)
               cmSELECT.CommandTimeout = 60

               ' Parameter name and type are the same as in the unsorted key overload.
               cmSELECT.Parameters.AddWithValue("@fldTransactionID", lngfldTransactionID)

               Using daAdapter As New SqlDataAdapter(cmSELECT)
                  GetDataTableSort = New clsDtTransaction

                  daAdapter.Fill(GetDataTableSort)
               End Using
            End Using
         Catch thrdEx As Threading.ThreadAbortException
            trTrace.Exception(thrdEx)
            Throw
         Catch excError As Exception
            trTrace.Exception(excError)
            Throw New ApplicationException("clsDbTransaction.GetDataTable: Error retrieving data from table ""Transaction"": " & excError.Message, excError)
         End Try
      End Using
   End Function


   ''' <summary>
   ''' Reads the whole table as the unfiltered table method does, but returns a clsDsTransaction
   ''' data set instead of a standalone table.
   ''' </summary>
   Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, _
                                     ByVal stTransaction As SqlTransaction) As clsDsTransaction
      Using trTrace As New modPerformance.TraceObject
         Try

            Dim strSelect As String = "SELECT [fldTransactionID], " & _
                                             "[fldProductCode], " & _
                                             "[fldGradeCode], " & _
                                             "[fldTransactionFresh], " & _
                                             "[fldPackageCode], " & _
                                             "[fldTransactionDateTime], " & _
                                             "[fldTransactionExpiryOffset], " & _
                                             "[fldTransactionExpiryDate], " & _
                                             "[fldTransactionPieces], " & _
                                             "[fldTransactionNetWeight], " & _
                                             "[fldTransactionExport], " & _
                                             "[fldOperatorCode], " & _
                                             "[fldTransactionCarton], " & _
                                             "[fldProductEAN], " & _
                                             "[fldTransactionStateID], " & _
                                             "[fldTransactionSold], " & _
                                             "[fldTransactionPC], " & _
                                             "[fldBatchID], " & _
                                             "[fldTrasnactionMark], " & _
                                             "[fldTrasnactionNote], " & _
                                             "[fldTransactionSupplier], " & _
                                             "[fldTransactionPrice], " & _
                                             "[fldTransactionCustomer], " & _
                                             "[fldTransactionTareWeight], " & _
                                             "[fldExternalSerial], " & _
                                             "[fldIsProcessed], " & _
                                             "[fldTransactionActualWeight] " & _
                                       "FROM [Transaction]"

            ' The command is set up exactly as in the table readers. Only the Fill target differs.
            Using cmSELECT As New SqlCommand(strSelect, scConnection, stTransaction)
               cmSELECT.CommandTimeout = 60

               Using daAdapter As New SqlDataAdapter(cmSELECT)
                  GetDataSet = New clsDsTransaction

                  ' Fill with a table name sends the result into the data set's table called
                  ' "Transaction", creating that table if the data set does not already contain
                  ' one. Columns are matched by name, so the SELECT aliases must match the data
                  ' set's column names.
                  daAdapter.Fill(GetDataSet, "Transaction")
               End Using
            End Using
         Catch thrdEx As Threading.ThreadAbortException
            trTrace.Exception(thrdEx)
            Throw
         Catch excError As Exception
            trTrace.Exception(excError)
            ' The message names GetDataSet, so a caller's log shows that a data set read failed.
            Throw New ApplicationException("clsDbTransaction.GetDataSet: Error retrieving data from table ""Transaction"": " & excError.Message, excError)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Data set read with a validated ORDER BY. An invalid or empty sort string fails before the
   ''' server is contacted, the same as in the table Sort variants.
   ''' </summary>
   Friend Shared Function GetDataSetSort(ByVal strOrderBy As String, _
                                         ByVal scConnection As SqlConnection, _
                                         ByVal stTransaction As SqlTransaction) As clsDsTransaction
      Using trTrace As New modPerformance.TraceObject
         Try

            Dim strSelect As String = "SELECT [fldTransactionID], " & _
                                             "[fldProductCode], " & _
                                             "[fldGradeCode], " & _
                                             "[fldTransactionFresh], " & _
                                             "[fldPackageCode], " & _
                                             "[fldTransactionDateTime], " & _
                                             "[fldTransactionExpiryOffset], " & _
                                             "[fldTransactionExpiryDate], " & _
                                             "[fldTransactionPieces], " & _
                                             "[fldTransactionNetWeight], " & _
                                             "[fldTransactionExport], " & _
                                             "[fldOperatorCode], " & _
                                             "[fldTransactionCarton], " & _
                                             "[fldProductEAN], " & _
                                             "[fldTransactionStateID], " & _
                                             "[fldTransactionSold], " & _
                                             "[fldTransactionPC], " & _
                                             "[fldBatchID], " & _
                                             "[fldTrasnactionMark], " & _
                                             "[fldTrasnactionNote], " & _
                                             "[fldTransactionSupplier], " & _
                                             "[fldTransactionPrice], " & _
                                             "[fldTransactionCustomer], " & _
                                             "[fldTransactionTareWeight], " & _
                                             "[fldExternalSerial], " & _
                                             "[fldIsProcessed], " & _
                                             "[fldTransactionActualWeight] " & _
                                       "FROM [Transaction] " & _
                                       "ORDER BY " & ValidateOrderBy(strOrderBy)

            Using cmSELECT As New SqlCommand(strSelect, scConnection, stTransaction)
               cmSELECT.CommandTimeout = 60

               Using daAdapter As New SqlDataAdapter(cmSELECT)
                  GetDataSetSort = New clsDsTransaction

                  ' Rows arrive already sorted by the server and are stored in that order in the
                  ' "Transaction" table of the data set.
                  daAdapter.Fill(GetDataSetSort, "Transaction")
               End Using
            End Using
         Catch thrdEx As Threading.ThreadAbortException
            trTrace.Exception(thrdEx)
            Throw
         Catch excError As Exception
            trTrace.Exception(excError)
            Throw New ApplicationException("clsDbTransaction.GetDataSet: Error retrieving data from table ""Transaction"": " & excError.Message, excError)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Data set form of the equality filter overload. Every parameter, string or not, is tested with
   ''' "=", because no LIKE choice is made here.
   ''' </summary>
   Friend Shared Function GetDataSet(ByVal scConnection As SqlConnection, _
                                     ByVal stTransaction As SqlTransaction, _
                                     ByVal ParamArray aspParams() As SqlParameter) As clsDsTransaction
      Using trTrace As New modPerformance.TraceObject
         Try

            Dim lstWhere As New List(Of String)

            Dim strSelect As String = "SELECT [fldTransactionID], " & _
                                             "[fldProductCode], " & _
                                             "[fldGradeCode], " & _
                                             "[fldTransactionFresh], " & _
                                             "[fldPackageCode], " & _
                                             "[fldTransactionDateTime], " & _
                                             "[fldTransactionExpiryOffset], " & _
                                             "[fldTransactionExpiryDate], " & _
                                             "[fldTransactionPieces], " & _
                                             "[fldTransactionNetWeight], " & _
                                             "[fldTransactionExport], " & _
                                             "[fldOperatorCode], " & _
                                             "[fldTransactionCarton], " & _
                                             "[fldProductEAN], " & _
                                             "[fldTransactionStateID], " & _
                                             "[fldTransactionSold], " & _
                                             "[fldTransactionPC], " & _
                                             "[fldBatchID], " & _
                                             "[fldTrasnactionMark], " & _
                                             "[fldTrasnactionNote], " & _
                                             "[fldTransactionSupplier], " & _
                                             "[fldTransactionPrice], " & _
                                             "[fldTransactionCustomer], " & _
                                             "[fldTransactionTareWeight], " & _
                                             "[fldExternalSerial], " & _
                                             "[fldIsProcessed], " & _
                                             "[fldTransactionActualWeight] " & _
                                       "FROM [Transaction]"

            ' Each parameter must carry the "@" prefix and is turned into "[column] = @column",
            ' the same as in the table overloads.
            For Each spParam As SqlParameter In aspParams
               If Not spParam.ParameterName.StartsWith("@") Then
                  Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
               End If
               lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)
            Next

            If lstWhere.Count > 0 Then
               ' Conditions are joined with AND, so each added parameter can only narrow the
               ' result.
               strSelect &= " WHERE " & Join(lstWhere.ToArray, " AND ")
            End If

            Using cmSELECT As New SqlCommand(strSelect, scConnection, stTransaction)
               cmSELECT.CommandTimeout = 60

               cmSELECT.Parameters.AddRange(aspParams)

               Using daAdapter As New SqlDataAdapter(cmSELECT)
                  GetDataSet = New clsDsTransaction

                  ' The filtered rows land in the data set's "Transaction" table, the same target
                  ' used by the unfiltered data set readers.
                  daAdapter.Fill(GetDataSet, "Transaction")
               End Using
            End Using
         Catch thrdEx As Threading.ThreadAbortException
            trTrace.Exception(thrdEx)
            Throw
         Catch excError As Exception
            trTrace.Exception(excError)
            Throw New ApplicationException("clsDbTransaction.GetDataSet: Error retrieving data from table ""Transaction"": " & excError.Message, excError)
         End Try
      End Using
   End Function

   ''' <summary>
   ''' Rebuilds a caller's sort expression from the fixed column list. Only bracketed canonical
   ''' column names and the literal words ASC or DESC end up in the returned text. Any unknown
   ''' column, stray word or empty term throws ArgumentException with the whole original expression
   ''' in the message. A Nothing argument fails at the Split call with a NullReferenceException,
   ''' which the callers also wrap.
   ''' </summary>
   Private Shared Function ValidateOrderBy(ByVal strOrderBy As String) As String
      ' These are the columns that can be sorted on, spelled exactly as in the SELECT lists above.
      ' The entry found is what gets emitted, so its spelling, not the caller's, ends up in the
      ' SQL.
      Dim astrColumns() As String = {"fldTransactionID", "fldProductCode", "fldGradeCode", "fldTransactionFresh", _
                                     "fldPackageCode", "fldTransactionDateTime", "fldTransactionExpiryOffset", _
                                     "fldTransactionExpiryDate", "fldTransactionPieces", "fldTransactionNetWeight", _
                                     "fldTransactionExport", "fldOperatorCode", "fldTransactionCarton", "fldProductEAN", _
                                     "fldTransactionStateID", "fldTransactionSold", "fldTransactionPC", "fldBatchID", _
                                     "fldTrasnactionMark", "fldTrasnactionNote", "fldTransactionSupplier", _
                                     "fldTransactionPrice", "fldTransactionCustomer", "fldTransactionTareWeight", _
                                     "fldExternalSerial", "fldIsProcessed", "fldTransactionActualWeight"}
      ' Collects one rebuilt term per comma-separated part of the input.
      Dim lstTerms As New List(Of String)
      ' An empty string splits into one empty term, and a trailing or doubled comma produces one
      ' too, so each of these cases throws on the next check instead of emitting an empty sort
      ' term.
      For Each strTerm As String In strOrderBy.Split(","c)
         ' Spaces, tabs and line breaks all separate words, and repeated separators are dropped,
         ' so "fldBatchID    DESC" splits into the same two parts as "fldBatchID DESC".
         Dim astrParts() As String = strTerm.Split(New Char() {" "c, ControlChars.Tab, ControlChars.Cr, ControlChars.Lf}, StringSplitOptions.RemoveEmptyEntries)
         ' Each term is a column alone or a column followed by a direction. Zero words (an empty
         ' term) or three or more words are rejected.
         If astrParts.Length < 1 OrElse astrParts.Length > 2 Then
            Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
         End If
         Dim strColumn As String = astrParts(0)
         ' A column may be written as [name] to match the bracketed form used in the SQL. The
         ' brackets are removed so the name can be looked up. "[]" becomes an empty name and fails
         ' the lookup below.
         If strColumn.StartsWith("[") AndAlso strColumn.EndsWith("]") AndAlso strColumn.Length >= 2 Then
            strColumn = strColumn.Substring(1, strColumn.Length - 2)
         End If
         ' Matching ignores case, so "fldproductcode" and "FLDPRODUCTCODE" both find the
         ' "fldProductCode" entry.
         Dim intIndex As Integer = Array.FindIndex(astrColumns, Function(strName As String) String.Equals(strName, strColumn, StringComparison.OrdinalIgnoreCase))
         ' A name missing from the whitelist, including one with spaces or brackets left inside
         ' it, is rejected here.
         If intIndex < 0 Then
            Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
         End If
         ' The output is rebuilt from the whitelist entry, not from the caller's text, and wrapped
         ' in brackets.
         Dim strResult As String = "[" & astrColumns(intIndex) & "]"
         ' With no second word, no direction is written, and SQL Server then sorts that column
         ' ascending.
         If astrParts.Length = 2 Then
            ' The direction word is also compared without regard to case, and it is written back
            ' in upper case.
            If String.Equals(astrParts(1), "ASC", StringComparison.OrdinalIgnoreCase) Then
               strResult &= " ASC"
            ElseIf String.Equals(astrParts(1), "DESC", StringComparison.OrdinalIgnoreCase) Then
               strResult &= " DESC"
            Else
               ' Any second word other than ASC or DESC fails the whole expression, even if the
               ' column before it is valid.
               Throw New ArgumentException("Invalid sort expression: " & strOrderBy)
            End If
         End If
         lstTerms.Add(strResult)
      Next
      ' Example: " [fldProductCode] desc , fldtransactiondatetime" becomes "[fldProductCode] DESC,
      ' [fldTransactionDateTime]", with one term per comma-separated input term, kept in the
      ' caller's order.
      Return Join(lstTerms.ToArray, ", ")
   End Function

End Class

' Reads payment totals and payment rows from the PosPaymentsTransaction table, either for one
' shift or for one sale. Shift queries join to Sales and count a payment only when its sale
' carries that shift ID; most also require fldSaleComplete = 1. Overloads without a connection
' argument open their own connection from g_strConnectionString and close it. Overloads that take
' a SqlConnection, and optionally a SqlTransaction, run on the caller's connection and leave it
' open, so they can see rows written inside the caller's transaction. Apart from thread aborts,
' failures are rethrown as ApplicationException with the method name, the original message and the
' original exception as inner exception.
Option Explicit On
Option Strict On

Imports System.Data.SqlTypes
Imports GalneVan.modGlobals
Imports GalneVan.modPerformance

Partial Public NotInheritable Class clsDbPosPaymentsTransaction

#Region "Methods"

#Region "GetShiftTotal"

    ''' <summary>
    ''' Sums TransactionAmount2 for one payment type across the completed sales of a shift, on a
    ''' connection of its own. For example, payments of 5.00 and 7.50 with that payment ID in
    ''' completed sales of the shift give 12.50. No matching rows give 0.
    ''' </summary>
    Friend Shared Function GetShiftTotal2ByType(lngShiftID As Long, lngPaymentID As Long) As Decimal

        ' Every exception caught below is passed to toTrace.Exception before it propagates, and
        ' the Using block wraps the Return as well.
        Using toTrace As New TraceObject

            ' Stays at the Decimal default of 0 unless the query returns a real number.
            Dim decResult As Decimal

            Try

                ' The inner join drops any payment whose TransactionSaleID has no Sales row, and
                ' payments of sales not flagged complete are excluded.
                Dim strSQL As String = "SELECT " &
                                       "SUM([PosPaymentsTransaction].[TransactionAmount2]) " &
                                       "FROM [PosPaymentsTransaction] " &
                                       "INNER JOIN [Sales] ON [PosPaymentsTransaction].[TransactionSaleID] = [Sales].[fldSaleID] " &
                                       "WHERE [Sales].[fldSaleComplete] = 1 AND [Sales].[fldSalesShiftID] = @fldSalesShiftID AND [PosPaymentsTransaction].[TransactionPaymentID] = @TransactionPaymentID"

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                        With scCommand

                            ' AddWithValue infers the SQL parameter type from the .NET type of the
                            ' argument, so the Long arguments are sent as bigint.
                            .Parameters.AddWithValue("@fldSalesShiftID", lngShiftID)
                            .Parameters.AddWithValue("@TransactionPaymentID", lngPaymentID)

                            ' ExecuteScalar returns the first column of the first row, which here
                            ' is the single aggregate value.
                            Dim oResult As Object = .ExecuteScalar()
                            ' SUM over zero matching rows still returns one row, holding DBNull.
                            ' Nothing would only come back for an empty result set. Both cases
                            ' leave the result at 0.
                            If oResult IsNot Nothing AndAlso TypeOf oResult IsNot DBNull Then
                                ' Converts the boxed numeric value from the reader to Decimal.
                                decResult = CType(oResult, Decimal)
                            End If

                        End With

                    End Using

                    ' Closes the connection before the Using block disposes it. Disposal would
                    ' also close it if an exception skipped this line.
                    scConnection.Close()

                End Using

            Catch ex As Threading.ThreadAbortException
                ' A thread abort is traced and rethrown as is, so it is not wrapped in
                ' ApplicationException.
                toTrace.Exception(ex)
                Throw
            Catch ex As Exception

                toTrace.Exception(ex)
                ' The ApplicationException keeps the original exception as InnerException, so the
                ' SQL error details remain available to callers.
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetShiftTotal2ByType: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)

            End Try

            Return decResult

        End Using

    End Function

    ''' <summary>
    ''' Does the same sum as the overload above, but on the caller's connection, which must already
    ''' be open because nothing here opens it. When the connection has a pending local transaction,
    ''' ADO.NET requires the command to be enlisted in it, so stTransaction must be that
    ''' transaction.
    ''' </summary>
    Friend Shared Function GetShiftTotal2ByType(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, lngShiftID As Long, lngPaymentID As Long) As Decimal

        Using toTrace As New TraceObject

            Dim decResult As Decimal

            Try

                Dim strSQL As String = "SELECT " &
                                       "SUM([PosPaymentsTransaction].[TransactionAmount2]) " &
                                       "FROM [PosPaymentsTransaction] " &
                                       "INNER JOIN [Sales] ON [PosPaymentsTransaction].[TransactionSaleID] = [Sales].[fldSaleID] " &
                                       "WHERE [Sales].[fldSaleComplete] = 1 AND [Sales].[fldSalesShiftID] = @fldSalesShiftID AND [PosPaymentsTransaction].[TransactionPaymentID] = @TransactionPaymentID"

                ' Enlisting the command in stTransaction lets the sum include rows the transaction
                ' has written but not yet committed.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    With scCommand

                        .Parameters.AddWithValue("@fldSalesShiftID", lngShiftID)
                        .Parameters.AddWithValue("@TransactionPaymentID", lngPaymentID)

                        Dim oResult As Object = .ExecuteScalar()
                        If oResult IsNot Nothing AndAlso TypeOf oResult IsNot DBNull Then
                            decResult = CType(oResult, Decimal)
                        End If

                    End With

                End Using

            Catch ex As Threading.ThreadAbortException
                toTrace.Exception(ex)
                Throw
            Catch ex As Exception

                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetShiftTotal2ByType: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)

            End Try

            Return decResult

        End Using

    End Function

    ''' <summary>
    ''' Returns every payment row of the completed sales of a shift as a typed table, using a
    ''' connection of its own. Unlike the sum methods, it does not trace exceptions.
    ''' </summary>
    Friend Shared Function GetShiftPayments(lngShiftID As Long) As clsDtPosPaymentsTransaction

        Dim dtResult As clsDtPosPaymentsTransaction

        Try

            ' Fill maps result columns onto table columns by name, so these names, including
            ' TransactonReceipt, must match the typed table's column names. A name with no match
            ' would be added as an extra column.
            Dim strSQL As String = "SELECT " &
                                   "ppt.[TransactionGuid], " &
                                   "ppt.[TransactionSaleID], " &
                                   "ppt.[TransactionPaymentID], " &
                                   "ppt.[TransactionAmount], " &
                                   "ppt.[TransactionAmount2], " &
                                   "ppt.[TransactonReceipt], " &
                                   "ppt.[TransactionRef], " &
                                   "ppt.[TransactionAuthNo], " &
                                   "ppt.[TransactionTimestamp], " &
                                   "ppt.[TransactionReversed], " &
                                   "ppt.[TransactionReversal], " &
                                   "ppt.[TransactionReversalOf] " &
                                   "FROM [PosPaymentsTransaction] ppt " &
                                   "INNER JOIN [Sales] s ON ppt.[TransactionSaleID] = s.[fldSaleID] " &
                                   "WHERE s.[fldSaleComplete] = 1 AND s.[fldSalesShiftID] = @fldSalesShiftID"

            Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)

                scConnection.Open()

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                    With scCommand

                        ' The shift ID is the only filter. Every payment type is returned.
                        .Parameters.AddWithValue("@fldSalesShiftID", lngShiftID)

                        Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                            ' The table is created just before Fill. Any failure throws out of the
                            ' method, so the Return is only reached after a successful fill.
                            dtResult = New clsDtPosPaymentsTransaction()
                            ' Adds one DataRow for each payment row returned. A shift with no
                            ' completed sales gives an empty table, not Nothing.
                            sdaAdapter.Fill(dtResult)

                        End Using

                    End With

                End Using

                ' Closes the connection before the Using block disposes it.
                scConnection.Close()

            End Using

        Catch ex As Threading.ThreadAbortException
            Throw
        Catch ex As Exception

            Throw New ApplicationException("clsDbPosPaymentsTransaction.GetShiftTotal2: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)

        End Try

        Return dtResult

    End Function

    ''' <summary>
    ''' Fills the same typed table on the caller's connection. This overload takes no transaction,
    ''' so it cannot be used while that connection has a pending local transaction.
    ''' </summary>
    Friend Shared Function GetShiftPayments(scConnection As SqlClient.SqlConnection, lngShiftID As Long) As clsDtPosPaymentsTransaction

        Dim dtResult As clsDtPosPaymentsTransaction

        Try

            Dim strSQL As String = "SELECT " &
                                   "ppt.[TransactionGuid], " &
                                   "ppt.[TransactionSaleID], " &
                                   "ppt.[TransactionPaymentID], " &
                                   "ppt.[TransactionAmount], " &
                                   "ppt.[TransactionAmount2], " &
                                   "ppt.[TransactonReceipt], " &
                                   "ppt.[TransactionRef], " &
                                   "ppt.[TransactionAuthNo], " &
                                   "ppt.[TransactionTimestamp], " &
                                   "ppt.[TransactionReversed], " &
                                   "ppt.[TransactionReversal], " &
                                   "ppt.[TransactionReversalOf] " &
                                   "FROM [PosPaymentsTransaction] ppt " &
                                   "INNER JOIN [Sales] s ON ppt.[TransactionSaleID] = s.[fldSaleID] " &
                                   "WHERE s.[fldSaleComplete] = 1 AND s.[fldSalesShiftID] = @fldSalesShiftID"

            Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                With scCommand

                    .Parameters.AddWithValue("@fldSalesShiftID", lngShiftID)

                    ' If scConnection is closed, SqlDataAdapter.Fill opens it and closes it again
                    ' afterwards. If it is already open, it is left open.
                    Using sdaAdapter As New SqlClient.SqlDataAdapter(scCommand)

                        dtResult = New clsDtPosPaymentsTransaction()
                        ' Fills a new table on each call, so earlier results are never merged in.
                        sdaAdapter.Fill(dtResult)

                    End Using

                End With

            End Using

        Catch ex As Threading.ThreadAbortException
            Throw
        Catch ex As Exception

            Throw New ApplicationException("clsDbPosPaymentsTransaction.GetShiftTotal2: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)

        End Try

        Return dtResult

    End Function

    ''' <summary>
    ''' Sums TransactionAmount, not TransactionAmount2, over all payment types in the completed
    ''' sales of a shift, on a connection of its own. No matching rows give 0.
    ''' </summary>
    Friend Shared Function GetShiftTotal(lngShiftID As Long) As Decimal

        Using toTrace As New TraceObject

            Dim decResult As Decimal

            Try

                ' Has the same join and completed-sale filter as the TransactionAmount2 queries,
                ' with no payment-type condition.
                Dim strSQL As String = "SELECT " &
                                       "SUM([PosPaymentsTransaction].[TransactionAmount]) " &
                                       "FROM [PosPaymentsTransaction] " &
                                       "INNER JOIN [Sales] ON [PosPaymentsTransaction].[TransactionSaleID] = [Sales].[fldSaleID] " &
                                       "WHERE [Sales].[fldSaleComplete] = 1 AND [Sales].[fldSalesShiftID] = @fldSalesShiftID"

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                        With scCommand

                            .Parameters.AddWithValue("@fldSalesShiftID", lngShiftID)

                            Dim oResult As Object = .ExecuteScalar()
                            If oResult IsNot Nothing AndAlso TypeOf oResult IsNot DBNull Then
                                decResult = CType(oResult, Decimal)
                            End If

                        End With

                    End Using

                    scConnection.Close()

                End Using

            Catch ex As Threading.ThreadAbortException
                toTrace.Exception(ex)
                Throw
            Catch ex As Exception

                toTrace.Exception(ex)
                ' The message names GetShiftTotal2 rather than this method, so search the logs for
                ' that text.
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetShiftTotal2: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)

            End Try

            Return decResult

        End Using

    End Function

    ''' <summary>
    ''' Sums TransactionAmount2 for a shift on the caller's open connection. The shift ID comes
    ''' first here, unlike the other overloads. If stTransaction is left as Nothing, the command
    ''' runs outside any transaction, which fails if the connection has a pending local transaction.
    ''' </summary>
    Friend Shared Function GetShiftTotal2(lngShiftID As Long, scConnection As SqlClient.SqlConnection, Optional stTransaction As SqlClient.SqlTransaction = Nothing) As Decimal

        Using toTrace As New TraceObject

            Dim decResult As Decimal

            Try

                Dim strSQL As String = "SELECT " &
                                       "SUM([PosPaymentsTransaction].[TransactionAmount2]) " &
                                       "FROM [PosPaymentsTransaction] " &
                                       "INNER JOIN [Sales] ON [PosPaymentsTransaction].[TransactionSaleID] = [Sales].[fldSaleID] " &
                                       "WHERE [Sales].[fldSaleComplete] = 1 AND [Sales].[fldSalesShiftID] = @fldSalesShiftID"

                ' Passing Nothing as the transaction is accepted by SqlCommand and leaves the
                ' command unenlisted.
                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    With scCommand

                        .Parameters.AddWithValue("@fldSalesShiftID", lngShiftID)

                        Dim oResult As Object = .ExecuteScalar()
                        If oResult IsNot Nothing AndAlso TypeOf oResult IsNot DBNull Then
                            decResult = CType(oResult, Decimal)
                        End If

                    End With

                End Using

            Catch ex As Threading.ThreadAbortException
                toTrace.Exception(ex)
                Throw
            Catch ex As Exception

                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetShiftTotal2: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)

            End Try

            Return decResult

        End Using

    End Function

    ''' <summary>
    ''' Sums TransactionAmount2 for a shift on the caller's open connection, with no transaction.
    ''' Overload resolution picks this one when the connection comes first and only the shift ID
    ''' follows.
    ''' </summary>
    Friend Shared Function GetShiftTotal2(scConnection As SqlClient.SqlConnection, lngShiftID As Long) As Decimal

        Using toTrace As New TraceObject

            Dim decResult As Decimal

            Try

                Dim strSQL As String = "SELECT " &
                                       "SUM([PosPaymentsTransaction].[TransactionAmount2]) " &
                                       "FROM [PosPaymentsTransaction] " &
                                       "INNER JOIN [Sales] ON [PosPaymentsTransaction].[TransactionSaleID] = [Sales].[fldSaleID] " &
                                       "WHERE [Sales].[fldSaleComplete] = 1 AND [Sales].[fldSalesShiftID] = @fldSalesShiftID"

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                    With scCommand

                        .Parameters.AddWithValue("@fldSalesShiftID", lngShiftID)

                        Dim oResult As Object = .ExecuteScalar()
                        If oResult IsNot Nothing AndAlso TypeOf oResult IsNot DBNull Then
                            decResult = CType(oResult, Decimal)
                        End If

                    End With

                End Using

            Catch ex As Threading.ThreadAbortException
                toTrace.Exception(ex)
                Throw
            Catch ex As Exception

                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetShiftTotal2: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)

            End Try

            Return decResult

        End Using

    End Function

    ''' <summary>
    ''' Sums TransactionAmount2 for a shift on the caller's open connection, enlisted in
    ''' stTransaction. With a non-Nothing transaction it gives the same result as the shift-first
    ''' overload above.
    ''' </summary>
    Friend Shared Function GetShiftTotal2(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, lngShiftID As Long) As Decimal

        Using toTrace As New TraceObject

            Dim decResult As Decimal

            Try

                Dim strSQL As String = "SELECT " &
                                       "SUM([PosPaymentsTransaction].[TransactionAmount2]) " &
                                       "FROM [PosPaymentsTransaction] " &
                                       "INNER JOIN [Sales] ON [PosPaymentsTransaction].[TransactionSaleID] = [Sales].[fldSaleID] " &
                                       "WHERE [Sales].[fldSaleComplete] = 1 AND [Sales].[fldSalesShiftID] = @fldSalesShiftID"

                Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                    With scCommand

                        .Parameters.AddWithValue("@fldSalesShiftID", lngShiftID)

                        Dim oResult As Object = .ExecuteScalar()
                        If oResult IsNot Nothing AndAlso TypeOf oResult IsNot DBNull Then
                            decResult = CType(oResult, Decimal)
                        End If

                    End With

                End Using

            Catch ex As Threading.ThreadAbortException
                toTrace.Exception(ex)
                Throw
            Catch ex As Exception

                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetShiftTotal2: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)

            End Try

            Return decResult

        End Using

    End Function

#End Region

#Region "GetTotal"

    ''' <summary>
    ''' Sums TransactionAmount over all payments of one sale, on a connection of its own. There is
    ''' no join to Sales, so the result ignores completion and shift. For example, tenders of 20.00
    ''' and 5.00 on the sale give 25.00; a sale with no payments gives 0.
    ''' </summary>
    Friend Shared Function GetTotal(lngTransactionSaleID As Long) As Decimal

        Using toTrace As New TraceObject

            Dim decResult As Decimal

            Try

                ' Filters on TransactionSaleID alone, so reversal rows are included with whatever
                ' sign they are stored with.
                Dim strSQL As String = "SELECT " &
                                           "SUM([TransactionAmount]) " &
                                       "FROM [PosPaymentsTransaction] " &
                                       "WHERE [TransactionSaleID] = @TransactionSaleID"

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                        With scCommand

                            .Parameters.AddWithValue("@TransactionSaleID", lngTransactionSaleID)

                            Dim oResult As Object = .ExecuteScalar()
                            If oResult IsNot Nothing AndAlso TypeOf oResult IsNot DBNull Then
                                decResult = CType(oResult, Decimal)
                            End If

                        End With

                    End Using

                    scConnection.Close()

                End Using

            Catch ex As Threading.ThreadAbortException
                toTrace.Exception(ex)
                Throw
            Catch ex As Exception

                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetTotal: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)

            End Try

            Return decResult

        End Using

    End Function

    ''' <summary>
    ''' Does the same as GetTotal, but sums TransactionAmount2. Again a sale with no payments gives
    ''' 0.
    ''' </summary>
    Friend Shared Function GetTotal2(lngTransactionSaleID As Long) As Decimal

        Using toTrace As New TraceObject

            Dim decResult As Decimal

            Try

                Dim strSQL As String = "SELECT " &
                                           "SUM([TransactionAmount2]) " &
                                       "FROM [PosPaymentsTransaction] " &
                                       "WHERE [TransactionSaleID] = @TransactionSaleID"

                Using scConnection As New SqlClient.SqlConnection(g_strConnectionString)

                    scConnection.Open()

                    Using scCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                        With scCommand

                            .Parameters.AddWithValue("@TransactionSaleID", lngTransactionSaleID)

                            Dim oResult As Object = .ExecuteScalar()
                            If oResult IsNot Nothing AndAlso TypeOf oResult IsNot DBNull Then
                                decResult = CType(oResult, Decimal)
                            End If

                        End With

                    End Using

                    scConnection.Close()

                End Using

            Catch ex As Threading.ThreadAbortException
                toTrace.Exception(ex)
                Throw
            Catch ex As Exception

                toTrace.Exception(ex)
                Throw New ApplicationException("clsDbPosPaymentsTransaction.GetTotal2: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)

            End Try

            Return decResult

        End Using

    End Function

#End Region

    ''' <summary>
    ''' Builds per-payment-type totals for a shift in two passes on the caller's open connection.
    ''' The first pass collects the payment IDs whose process is CASH. The second pass reads every
    ''' payment of the shift and adds TransactionAmountRounded for cash types and TransactionAmount
    ''' for the rest. This query has no fldSaleComplete filter. Example: cash ID 1 and card ID 2,
    ''' with rows (1, 9.98, 10.00), (2, 5.00, 5.00) and (1, 3.02, 3.00), give {1: 13.00, 2: 5.00}.
    ''' </summary>
    Friend Shared Function GetPaymentTotalsDictionary(scConnection As SqlClient.SqlConnection, lngShiftID As Long) As Dictionary(Of Integer, Decimal)

        Dim dictResult As New Dictionary(Of Integer, Decimal)

        Dim strSQL As String
        ' Holds the cash payment IDs from the first query. The second pass looks each row's
        ' payment ID up in it.
        Dim listCash As New List(Of Integer)

        Try

            ' LIKE with no wildcard characters matches the whole value, compared under the
            ' column's collation.
            strSQL = "SELECT [fldPaymentID] FROM [Payments] WHERE [fldPaymentProcess] LIKE 'CASH'"

            Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                ' The first reader is fully read and closed before the second command runs,
                ' because one connection without MARS cannot have two open readers.
                Using srdReader As SqlClient.SqlDataReader = cmCommand.ExecuteReader()

                    While srdReader.Read()
                        listCash.Add(CType(srdReader.Item(0), Integer))
                    End While

                    srdReader.Close()

                End Using

            End Using

            ' Column order matters: index 0 is the payment ID, 1 the exact amount and 2 the
            ' rounded amount, as read below.
            strSQL = "SELECT ppt.[TransactionPaymentID], ppt.[TransactionAmount], ppt.[TransactionAmountRounded] FROM [PosPaymentsTransaction] ppt " &
                     "INNER JOIN [Sales] s ON s.[fldSaleID] = ppt.[TransactionSaleID] " &
                     "WHERE s.[fldSalesShiftID] = @fldSalesShiftID"

            Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection)

                cmCommand.Parameters.AddWithValue("@fldSalesShiftID", lngShiftID)

                Using srdReader As SqlClient.SqlDataReader = cmCommand.ExecuteReader

                    Dim decValue As Decimal
                    While srdReader.Read

                        ' Cash payment types use the rounded amount, and all other types use the
                        ' exact amount.
                        If listCash.Contains(CType(srdReader.Item(0), Integer)) Then
                            ' A DBNull in the chosen amount column makes CType throw
                            ' InvalidCastException, which the outer catch turns into an
                            ' ApplicationException.
                            decValue = CType(srdReader.Item(2), Decimal)

                        Else
                            decValue = CType(srdReader.Item(1), Decimal)

                        End If

                        ' Adds to the running total for a payment ID already seen, and otherwise
                        ' starts a new entry. Only payment IDs that occur in the shift become
                        ' keys, so a shift with no payments gives an empty dictionary.
                        If dictResult.ContainsKey(CType(srdReader.Item(0), Integer)) Then
                            dictResult(CType(srdReader.Item(0), Integer)) += decValue

                        Else
                            dictResult.Add(CType(srdReader.Item(0), Integer), decValue)

                        End If

                    End While

                    srdReader.Close()

                End Using

            End Using

        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception

            Throw New ApplicationException("clsDbPosPaymentsTransaction.GetPaymentTotalsDictionary: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)

        End Try

        Return dictResult

    End Function

    ''' <summary>
    ''' Does the same two-pass grouping as the overload above, with both commands enlisted in
    ''' stTransaction. This lets it run on a connection with a pending transaction and see that
    ''' transaction's uncommitted payments.
    ''' </summary>
    Friend Shared Function GetPaymentTotalsDictionary(scConnection As SqlClient.SqlConnection, stTransaction As SqlClient.SqlTransaction, lngShiftID As Long) As Dictionary(Of Integer, Decimal)

        Dim dictResult As New Dictionary(Of Integer, Decimal)

        Dim strSQL As String
        Dim listCash As New List(Of Integer)

        Try

            ' Matches the cash payment types in the same way as the non-transaction overload, so
            ' both overloads pick rounded amounts for the same IDs.
            strSQL = "SELECT [fldPaymentID] FROM [Payments] WHERE [fldPaymentProcess] LIKE 'CASH'"

            Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                Using srdReader As SqlClient.SqlDataReader = cmCommand.ExecuteReader()

                    While srdReader.Read()
                        listCash.Add(CType(srdReader.Item(0), Integer))
                    End While

                    srdReader.Close()

                End Using

            End Using

            ' Has the same column order as the other overload: payment ID, exact amount, rounded
            ' amount.
            strSQL = "SELECT ppt.[TransactionPaymentID], ppt.[TransactionAmount], ppt.[TransactionAmountRounded] FROM [PosPaymentsTransaction] ppt " &
                     "INNER JOIN [Sales] s ON s.[fldSaleID] = ppt.[TransactionSaleID] " &
                     "WHERE s.[fldSalesShiftID] = @fldSalesShiftID"

            Using cmCommand As New SqlClient.SqlCommand(strSQL, scConnection, stTransaction)

                cmCommand.Parameters.AddWithValue("@fldSalesShiftID", lngShiftID)

                Using srdReader As SqlClient.SqlDataReader = cmCommand.ExecuteReader

                    Dim decValue As Decimal
                    While srdReader.Read

                        If listCash.Contains(CType(srdReader.Item(0), Integer)) Then
                            decValue = CType(srdReader.Item(2), Decimal)

                        Else
                            decValue = CType(srdReader.Item(1), Decimal)

                        End If

                        If dictResult.ContainsKey(CType(srdReader.Item(0), Integer)) Then
                            dictResult(CType(srdReader.Item(0), Integer)) += decValue

                        Else
                            dictResult.Add(CType(srdReader.Item(0), Integer), decValue)

                        End If

                    End While

                    srdReader.Close()

                End Using

            End Using

        Catch ex As System.Threading.ThreadAbortException
            Throw
        Catch ex As Exception

            Throw New ApplicationException("clsDbPosPaymentsTransaction.GetPaymentTotalsDictionary: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)

        End Try

        Return dictResult

    End Function

#End Region

End Class

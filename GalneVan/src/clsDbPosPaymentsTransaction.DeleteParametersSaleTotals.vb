' Data access for the [PosPaymentsTransaction] table. Rows can be deleted by key or by a list of
' SqlParameters, and an already loaded typed DataTable can be filtered in memory using those same
' parameters rewritten as DataTable expressions. Factory functions build typed SqlParameters named
' "@" plus the column name; Delete and both lookups rely on that convention to derive column
' names. The scalar queries SUM payment amounts per sale, per sale and payment, or per shift.
' Overloads without a connection argument open their own from g_strConnectionString, and the rest
' run on the caller's connection and optional transaction.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbPosPaymentsTransaction

    ''' <summary>
    ''' Delete data from table "PosPaymentsTransaction"
    ''' </summary>
    ''' <param name="scConnection">Database connection to use</param>
    ''' <param name="stTransaction">Database transaction to include query under (optional)</param>
    ''' <param name="guidTransactionGuid">Row to delete</param>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal guidTransactionGuid As Guid)
        ' The trace object spans the whole call and is disposed even when an exception leaves the
        ' method; both catch blocks hand it the exception before rethrowing.
        Using clsTrace As New modPerformance.TraceObject

            Try
                Dim strQuery As String = "DELETE FROM [PosPaymentsTransaction] WHERE [TransactionGuid] = @TransactionGuid"
                ' stTransaction may be Nothing. When the connection has a pending local
                ' transaction, SqlClient requires the command to carry that transaction, so
                ' callers must pass it.
                Using cmdQuery As New SqlCommand(strQuery, scConnection, stTransaction)
                    ' Timeout is in seconds, double the SqlCommand default of 30.
                    cmdQuery.CommandTimeout = 60

                    ' AddWithValue infers uniqueidentifier from the Guid. The affected-row count
                    ' is ignored, so a Guid that matches nothing completes without error.
                    cmdQuery.Parameters.AddWithValue("@TransactionGuid", guidTransactionGuid)

                    cmdQuery.ExecuteNonQuery()
                End Using

            Catch exThread As Threading.ThreadAbortException
                ' A ThreadAbortException is rethrown unchanged with Throw so it is not wrapped
                ' into the ApplicationException below.
                clsTrace.Exception(exThread)
                Throw
            Catch ex As System.Exception
                clsTrace.Exception(ex)
                ' Every other failure is wrapped with the method name in the message; the original
                ' exception stays as InnerException with its stack trace.
                Throw New System.ApplicationException("clsDbPosPaymentsTransaction.Delete: Error deleting data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try

        End Using
    End Sub



    ''' <summary>
    ''' Delete data from table "PosPaymentsTransaction"
    ''' </summary>
    ''' <param name="scConnection">Database connection to use</param>
    ''' <param name="stTransaction">Database transaction to include query under (optional)</param>
    ''' <param name="aspParams">Database parameters with search to filter rows deleted</param>
    Friend Shared Sub Delete(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal ParamArray aspParams() As SqlParameter)
        Using clsTrace As New modPerformance.TraceObject
            Try
                Dim strQuery As String
                Dim lstWhere As New List(Of String)

                ' The WHERE clause is built only from parameter names. For example,
                ' ParamTransactionSaleID(5) and ParamTransactionPaymentID(2) give "DELETE FROM
                ' [PosPaymentsTransaction] WHERE [TransactionSaleID] = @TransactionSaleID AND
                ' [TransactionPaymentID] = @TransactionPaymentID".
                strQuery = "DELETE FROM [PosPaymentsTransaction]"
                For Each spParam As SqlParameter In aspParams

                    ' The name serves as both the SQL placeholder and the source of the column
                    ' name, so a name without "@" could not be both. The check runs before any SQL
                    ' is sent.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    ' Trim("@"c) strips "@" from both ends of the name, so a parameter works here
                    ' only if its name, minus "@", is a real column name.
                    lstWhere.Add("[" & spParam.ParameterName.Trim("@"c) & "] = " & spParam.ParameterName)

                Next
                ' With an empty parameter list no WHERE clause is added, and the statement deletes
                ' every row in the table.
                If lstWhere.Count > 0 Then
                    strQuery &= " WHERE " & Join(lstWhere.ToArray, " AND ")
                End If

                Using cmdQuery As New SqlCommand(strQuery, scConnection, stTransaction)
                    cmdQuery.CommandTimeout = 60
                    ' The caller's parameter objects are added directly. A SqlParameter can belong
                    ' to only one command's parameter collection, so build fresh ones with the
                    ' Param helpers for each call rather than reusing them.
                    cmdQuery.Parameters.AddRange(aspParams)
                    cmdQuery.ExecuteNonQuery()
                End Using

            Catch exThread As Threading.ThreadAbortException
                clsTrace.Exception(exThread)
                Throw
            Catch ex As System.Exception
                clsTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosPaymentsTransaction.Delete: Error deleting data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try

        End Using
    End Sub


    ''' <summary>
    ''' Filter for a set of rows from a loaded "PosPaymentsTransaction" data table and return a single data row
    ''' </summary>
    ''' <param name="dtTable">Data table to filter values from</param>
    ''' <param name="aspParams">Parameters to use to search for data</param>
    ''' <returns>Result of search, Nothing if not found</returns>
    Friend Shared Function LookupDataRowFromTable(ByVal dtTable As clsDbPosPaymentsTransaction.clsDtPosPaymentsTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbPosPaymentsTransaction.clsDrPosPaymentsTransaction
        Using clsTrace As New modPerformance.TraceObject
            Dim lstSelect As New List(Of String)

            Try
                ' Each parameter becomes one DataTable.Select expression term, "Column = literal",
                ' with the column taken from the name after its first character. The type tests
                ' run in a fixed order because later tests would also match earlier types.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    If TypeOf spParam.Value Is String Then
                        ' Single quotes are doubled for the expression parser. For example, a
                        ' value of O'Brien on @TransactonReceipt becomes TransactonReceipt =
                        ' 'O''Brien'. Strings are tested before IsNumeric because IsNumeric("12")
                        ' is True, and this order keeps numeric-looking strings quoted.
                        lstSelect.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        ' Booleans are tested before IsNumeric because the Visual Basic IsNumeric
                        ' returns True for a Boolean. This order yields "TransactionReversed =
                        ' True" rather than a numeric form.
                        lstSelect.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
                    ElseIf TypeOf spParam.Value Is Date Then
                        ' Dates are written as #...# expression literals in month/day/year order
                        ' with seven fractional-second digits. The invariant culture keeps the
                        ' separators stable whatever the thread culture is.
                        lstSelect.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        ' Invariant number formatting keeps "." as the decimal separator, so a
                        ' Decimal 12.5 on @TransactionAmount gives TransactionAmount = 12.5 even
                        ' under a comma-decimal culture.
                        lstSelect.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid Then
                        ' A Guid is written as its quoted default string form.
                        lstSelect.Add(spParam.ParameterName.Substring(1) & " = '" & CType(spParam.Value, Guid).ToString & "'")
                    Else
                        ' A DBNull value lands here and throws, so a NULL cannot be used as a
                        ' lookup criterion. A Value of Nothing makes GetType throw a
                        ' NullReferenceException, which the general catch below then wraps.
                        Throw New System.ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString() & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If

                Next

                ' The terms are joined with AND. An empty parameter list gives an empty filter,
                ' and Select("") returns all rows, so the first row of the table comes back.
                Dim adrResults As clsDbPosPaymentsTransaction.clsDrPosPaymentsTransaction() = dtTable.Select(String.Join(" AND ", lstSelect.ToArray))

                If (adrResults Is Nothing) OrElse (adrResults.Length = 0) Then
                    Return Nothing
                End If

                ' Only the first match is returned, and any further matches are silently ignored.
                ' Callers needing all matches use LookupDataTableFromTable.
                Return adrResults(0)
            Catch exThread As Threading.ThreadAbortException
                ' Here a ThreadAbortException is rethrown without being passed to the trace
                ' object, unlike in Delete.
                Throw
            Catch ex As System.Exception
                clsTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosPaymentsTransaction.LookupDataRowFromTable: Error filtering data in table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Filter for a set of rows from a loaded "PosPaymentsTransaction" data table and return the result as a new data table
    ''' </summary>
    ''' <param name="dtTable">Data table to filter values from</param>
    ''' <param name="aspParams">Parameters to use to search for data</param>
    ''' <returns>Result of search</returns>
    Friend Shared Function LookupDataTableFromTable(ByVal dtTable As clsDbPosPaymentsTransaction.clsDtPosPaymentsTransaction, ByVal ParamArray aspParams() As SqlParameter) As clsDbPosPaymentsTransaction.clsDtPosPaymentsTransaction
        Using clsTrace As New modPerformance.TraceObject
            Dim lstSelect As New List(Of String)

            Try
                ' The result table is created before filtering, so the caller always receives a
                ' table, which is empty when nothing matches.
                Dim dtResult As New clsDbPosPaymentsTransaction.clsDtPosPaymentsTransaction

                ' This builds the same filter terms as LookupDataRowFromTable, with the same type
                ' order and the same exceptions for unsupported or null values.
                For Each spParam As SqlParameter In aspParams
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New System.ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)

                    If TypeOf spParam.Value Is String Then
                        lstSelect.Add(spParam.ParameterName.Substring(1) & " = '" & CStr(spParam.Value).Replace("'", "''") & "'")
                    ElseIf TypeOf spParam.Value Is Boolean Then
                        lstSelect.Add(spParam.ParameterName.Substring(1) & " = " & CStr(CBool(spParam.Value)))
                    ElseIf TypeOf spParam.Value Is Date Then
                        lstSelect.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.DateTimeFormat, spParam.ParameterName.Substring(1) & " = #{0:MM/dd/yyyy HH:mm:ss.fffffff}#", spParam.Value))
                    ElseIf IsNumeric(spParam.Value) Then
                        lstSelect.Add(String.Format(System.Globalization.CultureInfo.InvariantCulture.NumberFormat, spParam.ParameterName.Substring(1) & " = {0}", spParam.Value))
                    ElseIf TypeOf spParam.Value Is Guid Then
                        lstSelect.Add(spParam.ParameterName.Substring(1) & " = '" & CType(spParam.Value, Guid).ToString & "'")
                    Else
                        Throw New System.ApplicationException("Cannot select by data type '" & spParam.Value.GetType.ToString() & "' on field [" & spParam.ParameterName.Substring(1) & "]")
                    End If
                Next

                Dim adrResults As clsDbPosPaymentsTransaction.clsDrPosPaymentsTransaction() = dtTable.Select(String.Join(" AND ", lstSelect.ToArray))

                If adrResults IsNot Nothing Then
                    For Each drRow As clsDbPosPaymentsTransaction.clsDrPosPaymentsTransaction In adrResults
                        ' ImportRow copies each row's values and RowState into dtResult. The
                        ' source table is left unchanged, and edits to returned rows do not reach
                        ' it.
                        dtResult.ImportRow(drRow)
                    Next
                End If

                Return dtResult
            Catch exThread As Threading.ThreadAbortException
                Throw
            Catch ex As System.Exception
                clsTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosPaymentsTransaction.LookupDataTableFromTable: Error filtering data in table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' The parameter name must equal "@" plus the column name; Delete and the lookup methods derive
    ''' the column from this name.
    ''' </summary>
    Friend Shared Function ParamTransactionGuid(ByVal guidTransactionGuid As Guid) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@TransactionGuid", .SqlDbType = SqlDbType.UniqueIdentifier, .Value = guidTransactionGuid}
    End Function

    Friend Shared Function ParamTransactionSaleID(ByVal lngTransactionSaleID As Long) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@TransactionSaleID", .SqlDbType = SqlDbType.BigInt, .Value = lngTransactionSaleID}
    End Function

    Friend Shared Function ParamTransactionPaymentID(ByVal lngTransactionPaymentID As Long) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@TransactionPaymentID", .SqlDbType = SqlDbType.BigInt, .Value = lngTransactionPaymentID}
    End Function

    Friend Shared Function ParamTransactionAmount(ByVal decTransactionAmount As Decimal) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@TransactionAmount", .SqlDbType = SqlDbType.Decimal, .Value = decTransactionAmount}
    End Function

    ''' <summary>
    ''' A Nothing argument is stored as DBNull.Value so the database receives NULL. Any other value
    ''' is stored as given.
    ''' </summary>
    Friend Shared Function ParamTransactionAmount2(ByVal decTransactionAmount2 As Nullable(Of Decimal)) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@TransactionAmount2"
        spParam.SqlDbType = SqlDbType.Decimal
        If decTransactionAmount2 Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decTransactionAmount2
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' The parameter name keeps the spelling TransactonReceipt, so Delete and the lookups target a
    ''' column of that exact name.
    ''' </summary>
    Friend Shared Function ParamTransactonReceipt(ByVal strTransactonReceipt As String) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@TransactonReceipt"
        spParam.SqlDbType = SqlDbType.VarChar
        If strTransactonReceipt Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strTransactonReceipt
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' This builds a LIKE "contains" pattern. "[" is escaped first so that the brackets added later
    ''' for "%" and "_" are not escaped again; for example, 10%_a becomes %10[%][_]a%. Unlike
    ''' ParamTransactonReceipt, Nothing is not mapped to DBNull, and the Replace call then throws,
    ''' so callers must pass a string. This parameter has the same name as the equality version, so
    ''' a command can take only one of the two.
    ''' </summary>
    Friend Shared Function LikeParamTransactonReceipt(ByVal strTransactonReceipt As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@TransactonReceipt", .SqlDbType = SqlDbType.VarChar, .Value = "%" & CStr(strTransactonReceipt).Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    Friend Shared Function ParamTransactionRef(ByVal strTransactionRef As String) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@TransactionRef"
        spParam.SqlDbType = SqlDbType.VarChar
        If strTransactionRef Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strTransactionRef
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Same escaping and wrapping as LikeParamTransactonReceipt, applied to the TransactionRef
    ''' column; a Nothing argument makes Replace throw.
    ''' </summary>
    Friend Shared Function LikeParamTransactionRef(ByVal strTransactionRef As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@TransactionRef", .SqlDbType = SqlDbType.VarChar, .Value = "%" & CStr(strTransactionRef).Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    Friend Shared Function ParamTransactionAuthNo(ByVal strTransactionAuthNo As String) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@TransactionAuthNo"
        spParam.SqlDbType = SqlDbType.VarChar
        If strTransactionAuthNo Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = strTransactionAuthNo
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' Same escaping and wrapping as LikeParamTransactonReceipt, applied to the TransactionAuthNo
    ''' column; a Nothing argument makes Replace throw.
    ''' </summary>
    Friend Shared Function LikeParamTransactionAuthNo(ByVal strTransactionAuthNo As String) As SqlParameter
        Return New SqlParameter With {.ParameterName = "@TransactionAuthNo", .SqlDbType = SqlDbType.VarChar, .Value = "%" & CStr(strTransactionAuthNo).Replace("[", "[[]").Replace("%", "[%]").Replace("_", "[_]") & "%"}
    End Function

    ''' <summary>
    ''' SqlDbType.DateTime is used. When this parameter is passed to the lookups, its value is
    ''' formatted with seven fractional-second digits instead.
    ''' </summary>
    Friend Shared Function ParamTransactionTimestamp(ByVal dtTransactionTimestamp As Nullable(Of DateTime)) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@TransactionTimestamp"
        spParam.SqlDbType = SqlDbType.DateTime
        If dtTransactionTimestamp Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = dtTransactionTimestamp
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' A Nothing argument becomes DBNull. In the in-memory lookups a DBNull value throws, so only
    ''' True or False can be used as a lookup criterion there.
    ''' </summary>
    Friend Shared Function ParamTransactionReversed(ByVal blnTransactionReversed As Nullable(Of Boolean)) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@TransactionReversed"
        spParam.SqlDbType = SqlDbType.Bit
        If blnTransactionReversed Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = blnTransactionReversed
        End If
        Return spParam
    End Function

    Friend Shared Function ParamTransactionReversal(ByVal blnTransactionReversal As Nullable(Of Boolean)) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@TransactionReversal"
        spParam.SqlDbType = SqlDbType.Bit
        If blnTransactionReversal Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = blnTransactionReversal
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' A Nothing argument becomes DBNull; otherwise the Guid is stored as a uniqueidentifier.
    ''' </summary>
    Friend Shared Function ParamTransactionReversalOf(ByVal guidTransactionReversalOf As Nullable(Of Guid)) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@TransactionReversalOf"
        spParam.SqlDbType = SqlDbType.UniqueIdentifier
        If guidTransactionReversalOf Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = guidTransactionReversalOf
        End If
        Return spParam
    End Function

    ''' <summary>
    ''' A Nothing argument becomes DBNull; otherwise the value is sent as SqlDbType.Decimal.
    ''' </summary>
    Friend Shared Function ParamTransactionAmountRounded(ByVal decTransactionAmountRounded As Nullable(Of Decimal)) As SqlParameter
        Dim spParam As New SqlParameter()
        spParam.ParameterName = "@TransactionAmountRounded"
        spParam.SqlDbType = SqlDbType.Decimal
        If decTransactionAmountRounded Is Nothing Then
            spParam.Value = DBNull.Value
        Else
            spParam.Value = decTransactionAmountRounded
        End If
        Return spParam
    End Function


    ''' <summary>
    ''' Execute Scalar Get Sale Total
    ''' </summary>
    Friend Shared Function GetSaleTotal(ByVal lngSaleID As Long) As Decimal
        ' This opens and closes its own connection from g_strConnectionString, so the query runs
        ' outside any transaction the caller holds.
        Using clsTrace As New modPerformance.TraceObject
            ' Assigning Nothing to a Decimal gives 0, and 0 is returned when no result is read.
            Dim decResults As Decimal = Nothing
            Try
                ' SUM adds every payment row of the sale. For example, rows of 10.00 and -2.50
                ' give 7.50. With no matching rows, SUM returns NULL.
                Dim strSQL As String = "SELECT SUM([PosPaymentsTransaction].[TransactionAmount]) FROM [PosPaymentsTransaction] WHERE [PosPaymentsTransaction].[TransactionSaleID] = @fldSaleID"
                Using scData As New SqlConnection(g_strConnectionString)
                    scData.Open()
                    Using cmdData As New SqlCommand(strSQL, scData)
                        cmdData.Parameters.AddWithValue("@fldSaleID", lngSaleID)
                        Dim objResults As Object = cmdData.ExecuteScalar
                        ' ExecuteScalar yields DBNull for a NULL SUM, and that case keeps the
                        ' default of 0 instead of failing in CDec.
                        If objResults IsNot Nothing AndAlso Not TypeOf objResults Is DBNull Then
                            decResults = CDec(objResults)
                        End If
                    End Using
                    ' Close is explicit, but the Using block would also close the connection on
                    ' dispose, including on the exception path.
                    scData.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                clsTrace.Exception(exThread)
                Throw
            Catch ex As System.Exception
                clsTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosPaymentsTransaction.GetSaleTotal: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
            Return decResults
        End Using
    End Function


    ''' <summary>
    ''' Execute Scalar Get Sale Total By Payment Type
    ''' </summary>
    Friend Shared Function GetSaleTotalByType(ByVal lngSaleID As Long, ByVal lngPaymentID As Long) As Decimal
        Using clsTrace As New modPerformance.TraceObject
            Dim decResults As Decimal = Nothing
            Try
                ' Payments are restricted to one sale and one payment ID. A sale with no rows for
                ' that ID returns 0.
                Dim strSQL As String = "SELECT SUM([PosPaymentsTransaction].[TransactionAmount]) FROM [PosPaymentsTransaction] WHERE [PosPaymentsTransaction].[TransactionSaleID] = @fldSaleID AND [PosPaymentsTransaction].[TransactionPaymentID] = @TransactionPaymentID"
                Using scData As New SqlConnection(g_strConnectionString)
                    scData.Open()
                    Using cmdData As New SqlCommand(strSQL, scData)
                        cmdData.Parameters.AddWithValue("@fldSaleID", lngSaleID)
                        cmdData.Parameters.AddWithValue("@TransactionPaymentID", lngPaymentID)
                        Dim objResults As Object = cmdData.ExecuteScalar
                        If objResults IsNot Nothing AndAlso Not TypeOf objResults Is DBNull Then
                            ' The Object result is converted to Decimal through an implicit
                            ' late-bound conversion rather than CDec.
                            decResults = objResults
                        End If
                    End Using
                    scData.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                clsTrace.Exception(exThread)
                Throw
            Catch ex As System.Exception
                clsTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosPaymentsTransaction.GetSaleTotalByType: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
            Return decResults
        End Using
    End Function

    ''' <summary>
    ''' Execute Scalar Get Total Sale Amount (Grand Total) by Payment Type for completed sales in a Shift
    ''' </summary>
    Friend Shared Function GetShiftTotalByType(ByVal lngShiftID As Long, ByVal lngPaymentID As Long, ByVal scConnection As SqlConnection, Optional ByVal stTransaction As SqlTransaction = Nothing) As Decimal
        Using clsTrace As New modPerformance.TraceObject
            Try
                ' Only payments on sales whose fldSaleComplete is 1 within the given shift are
                ' summed. For example, a completed sale with 20.00 for the payment ID plus an
                ' incomplete one with 5.00 gives 20.00.
                Dim strSQL As String = "SELECT SUM([PosPaymentsTransaction].[TransactionAmount]) FROM [PosPaymentsTransaction] INNER JOIN [Sales] ON [PosPaymentsTransaction].[TransactionSaleID] = [Sales].[fldSaleID] WHERE [Sales].[fldSaleComplete] = 1 AND [Sales].[fldSalesShiftID] = @fldSalesShiftID AND [PosPaymentsTransaction].[TransactionPaymentID] = @TransactionPaymentID"
                ' The caller's connection must already be open. stTransaction defaults to Nothing
                ' and must be supplied if that connection has a pending transaction.
                Using cmdData As New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdData.Parameters.AddWithValue("@fldSalesShiftID", lngShiftID)
                    cmdData.Parameters.AddWithValue("@TransactionPaymentID", lngPaymentID)
                    Dim objResults As Object = cmdData.ExecuteScalar
                    Dim decResults As Decimal = Nothing
                    If objResults IsNot Nothing AndAlso Not TypeOf objResults Is DBNull Then
                        decResults = objResults
                    End If
                    ' Returning inside Using still disposes the command. DBNull from SUM leaves
                    ' the result at 0.
                    Return decResults
                End Using
            Catch exThread As Threading.ThreadAbortException
                clsTrace.Exception(exThread)
                Throw
            Catch ex As System.Exception
                clsTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosPaymentsTransaction.GetShiftTotalByType: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Execute Scalar Get Sale Total 2
    ''' </summary>
    Friend Shared Function GetSaleTotal2(ByVal lngSaleID As Long) As Decimal
        Using clsTrace As New modPerformance.TraceObject
            Dim decResults As Decimal = Nothing
            Try
                ' TransactionAmount2 can be NULL, since ParamTransactionAmount2 maps Nothing to
                ' DBNull. SUM skips NULLs, so a sale whose TransactionAmount2 values are all NULL
                ' returns 0.
                Dim strSQL As String = "SELECT SUM([PosPaymentsTransaction].[TransactionAmount2]) FROM [PosPaymentsTransaction] WHERE [PosPaymentsTransaction].[TransactionSaleID] = @fldSaleID"
                Using scData As New SqlConnection(g_strConnectionString)
                    scData.Open()
                    Using cmdData As New SqlCommand(strSQL, scData)
                        cmdData.Parameters.AddWithValue("@fldSaleID", lngSaleID)
                        Dim objResults As Object = cmdData.ExecuteScalar
                        If objResults IsNot Nothing AndAlso Not TypeOf objResults Is DBNull Then
                            decResults = CDec(objResults)
                        End If
                    End Using
                    scData.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                clsTrace.Exception(exThread)
                Throw
            Catch ex As System.Exception
                clsTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosPaymentsTransaction.GetSaleTotal2: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
            Return decResults
        End Using
    End Function

    ''' <summary>
    ''' Execute Scalar Get Sale Total 2
    ''' </summary>
    Friend Shared Function GetSaleTotal2(ByVal scConnection As SqlConnection, ByVal lngSaleID As Long) As Decimal
        Using clsTrace As New modPerformance.TraceObject
            Try
                Dim strSQL As String = "SELECT SUM([PosPaymentsTransaction].[TransactionAmount2]) FROM [PosPaymentsTransaction] WHERE [PosPaymentsTransaction].[TransactionSaleID] = @fldSaleID"
                ' No transaction is attached to the command. If scConnection has a pending local
                ' transaction, SqlClient makes ExecuteScalar throw, and that error is wrapped
                ' below.
                Using cmdData As New SqlCommand(strSQL, scConnection)
                    cmdData.Parameters.AddWithValue("@fldSaleID", lngSaleID)
                    Dim objResults As Object = cmdData.ExecuteScalar
                    Dim decResults As Decimal = Nothing
                    If objResults IsNot Nothing AndAlso Not TypeOf objResults Is DBNull Then
                        decResults = CDec(objResults)
                    End If
                    Return decResults
                End Using
            Catch exThread As Threading.ThreadAbortException
                clsTrace.Exception(exThread)
                Throw
            Catch ex As System.Exception
                clsTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosPaymentsTransaction.GetSaleTotal2: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Execute Scalar Get Sale Total 2 By Payment Type
    ''' </summary>
    Friend Shared Function GetSaleTotal2ByType(ByVal lngSaleID As Long, ByVal lngPaymentID As Long) As Decimal
        Using clsTrace As New modPerformance.TraceObject
            Dim decResults As Decimal = Nothing
            Try
                ' This is the TransactionAmount2 counterpart of GetSaleTotalByType, filtered by
                ' sale and payment ID on its own connection.
                Dim strSQL As String = "SELECT SUM([PosPaymentsTransaction].[TransactionAmount2]) FROM [PosPaymentsTransaction] WHERE [PosPaymentsTransaction].[TransactionSaleID] = @fldSaleID AND [PosPaymentsTransaction].[TransactionPaymentID] = @TransactionPaymentID"
                Using scData As New SqlConnection(g_strConnectionString)
                    scData.Open()
                    Using cmdData As New SqlCommand(strSQL, scData)
                        cmdData.Parameters.AddWithValue("@fldSaleID", lngSaleID)
                        cmdData.Parameters.AddWithValue("@TransactionPaymentID", lngPaymentID)
                        Dim objResults As Object = cmdData.ExecuteScalar
                        If objResults IsNot Nothing AndAlso Not TypeOf objResults Is DBNull Then
                            decResults = objResults
                        End If
                    End Using
                    scData.Close()
                End Using
            Catch exThread As Threading.ThreadAbortException
                clsTrace.Exception(exThread)
                Throw
            Catch ex As System.Exception
                clsTrace.Exception(ex)
                Throw New System.ApplicationException("clsDbPosPaymentsTransaction.GetSaleTotal2ByType: Error retrieving data from table ""PosPaymentsTransaction"": " & ex.Message, ex)
            End Try
            ' This returns 0 when nothing matched or all matched TransactionAmount2 values were
            ' NULL.
            Return decResults
        End Using
    End Function


End Class

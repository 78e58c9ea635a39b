' Writes one row of the SALES table, identified by fldSaleID, by running a parameterised UPDATE on
' a SqlConnection the caller supplies and has already opened; these methods neither open nor close
' it. Three overloads set all eighteen non-key columns, taking the values from typed arguments,
' from a clsDrSALES row, or from typed arguments plus a SqlTransaction. The fourth builds its SET
' list from whatever SqlParameters the caller passes. Each overload runs inside a
' modPerformance.TraceObject and reports exceptions to it. ThreadAbortException is rethrown
' unchanged, and every other exception is wrapped in an ApplicationException that keeps the
' original as InnerException.
Option Strict On

Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSALES
#Region "Field Name Constants"
#End Region
    ' All members of this method are auto-generated. If you wish to make 
    ' modifications then please use a partial class outside of Database_Classes_Auto_Generated.
    Friend Shared Sub Update( _
                ByVal scConnection As SqlConnection, _
                ByVal lngfldSaleID As Long, _
                ByVal dtfldSaleDateTime As Date, _
                ByVal shtfldOperatorCode As Nullable(Of Short), _
                ByVal lngfldCustomerID As Long, _
                ByVal decfldSaleMoneyReceived As Nullable(Of Decimal), _
                ByVal lngfldDiscountResonID As Nullable(Of Long), _
                ByVal lngfldDiscountTypeID As Nullable(Of Long), _
                ByVal decfldSaleDiscount As Nullable(Of Decimal), _
                ByVal strfldSaleInvoiceNumber As String, _
                ByVal decfldSaleMarkDown As Nullable(Of Decimal), _
                ByVal strfldSaleComputerName As String, _
                ByVal blnfldSaledHold As Nullable(Of Boolean), _
                ByVal strfldSaleHoldComment As String, _
                ByVal lngfldSalesShiftID As Nullable(Of Long), _
                ByVal decfldSaleGrandTotalEx As Nullable(Of Decimal), _
                ByVal strfldSalePostcode As String, _
                ByVal blnfldSaleComplete As Nullable(Of Boolean), _
                ByVal strfldSaleInTender As String, _
                ByVal decfldSaleTaxTotal As Nullable(Of Decimal) _
            )
        ' The Using block disposes the trace object on every exit path, including both rethrow
        ' paths in the Catch clauses below, so the trace is closed however the update ends.
        Using LogTimeTrace As New modPerformance.TraceObject
            Try
                ' Every non-key column is assigned, so this is a full overwrite: an argument
                ' passed as Nothing sets that column to NULL rather than leaving it unchanged.
                ' fldSaleID appears only in the WHERE clause, so the key itself cannot be changed
                ' through this statement.
                Const strSQL As String = _
                    "UPDATE [SALES]" & _
                    " SET [fldSaleDateTime] = @fldSaleDateTime" & _
                    ", [fldOperatorCode] = @fldOperatorCode" & _
                    ", [fldCustomerID] = @fldCustomerID" & _
                    ", [fldSaleMoneyReceived] = @fldSaleMoneyReceived" & _
                    ", [fldDiscountResonID] = @fldDiscountResonID" & _
                    ", [fldDiscountTypeID] = @fldDiscountTypeID" & _
                    ", [fldSaleDiscount] = @fldSaleDiscount" & _
                    ", [fldSaleInvoiceNumber] = @fldSaleInvoiceNumber" & _
                    ", [fldSaleMarkDown] = @fldSaleMarkDown" & _
                    ", [fldSaleComputerName] = @fldSaleComputerName" & _
                    ", [fldSaledHold] = @fldSaledHold" & _
                    ", [fldSaleHoldComment] = @fldSaleHoldComment" & _
                    ", [fldSalesShiftID] = @fldSalesShiftID" & _
                    ", [fldSaleGrandTotalEx] = @fldSaleGrandTotalEx" & _
                    ", [fldSalePostcode] = @fldSalePostcode" & _
                    ", [fldSaleComplete] = @fldSaleComplete" & _
                    ", [fldSaleInTender] = @fldSaleInTender" & _
                    ", [fldSaleTaxTotal] = @fldSaleTaxTotal" & _
                     " WHERE [fldSaleID] = @fldSaleID"
                ' No transaction is given to this command. If the connection has a pending local
                ' SqlTransaction, SqlClient refuses to execute it, so such callers must use the
                ' overload that takes stTransaction.
                Using cmdToExecute As SqlCommand = (New SqlCommand(strSQL, scConnection))
                    ' The timeout is in seconds. A statement that waits longer than 5 seconds, for
                    ' example on a lock held by another session, ends in a SqlException, and the
                    ' generic Catch below wraps it.
                    cmdToExecute.CommandTimeout = 5
                    ' The key is added first although it appears last in the SQL. Parameters bind
                    ' by name, so the order of Add calls does not matter, but every name used in
                    ' strSQL must be added exactly once.
                    cmdToExecute.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = lngfldSaleID
                    cmdToExecute.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = dtfldSaleDateTime
                    ' Each nullable argument is checked for Nothing and mapped to DBNull.Value. A
                    ' parameter whose Value is Nothing is treated by SqlClient as not supplied,
                    ' and the query would fail instead of writing NULL.
                    If shtfldOperatorCode Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = DBNull.Value
                    Else
                        ' When the Nullable has a value, it is boxed as its underlying Short, so
                        ' the SmallInt parameter receives a plain number.
                        cmdToExecute.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    End If
                    ' fldCustomerID and fldSaleDateTime are non-nullable arguments, so they are
                    ' always sent as values and never as NULL.
                    cmdToExecute.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID
                    If decfldSaleMoneyReceived Is Nothing Then
                        ' Money columns hold amounts with four decimal places. A Decimal outside
                        ' the money range fails at execution, and that failure is wrapped by the
                        ' generic Catch.
                        cmdToExecute.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = decfldSaleMoneyReceived
                    End If
                    If lngfldDiscountResonID Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
                    End If
                    If lngfldDiscountTypeID Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = lngfldDiscountTypeID
                    End If
                    If decfldSaleDiscount Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = decfldSaleDiscount
                    End If
                    ' For strings, only Nothing becomes NULL. An empty string is sent as an empty
                    ' VarChar, so "" and Nothing store different values. With no size given,
                    ' SqlClient derives the parameter size from each value's length.
                    If strfldSaleInvoiceNumber Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = strfldSaleInvoiceNumber
                    End If
                    If decfldSaleMarkDown Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = decfldSaleMarkDown
                    End If
                    If strfldSaleComputerName Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = strfldSaleComputerName
                    End If
                    ' A Nullable(Of Boolean) goes to a Bit parameter, so True is stored as 1 and
                    ' False as 0. Only Nothing produces NULL.
                    If blnfldSaledHold Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = blnfldSaledHold
                    End If
                    If strfldSaleHoldComment Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = strfldSaleHoldComment
                    End If
                    If lngfldSalesShiftID Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
                    End If
                    If decfldSaleGrandTotalEx Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = decfldSaleGrandTotalEx
                    End If
                    If strfldSalePostcode Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = strfldSalePostcode
                    End If
                    If blnfldSaleComplete Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = blnfldSaleComplete
                    End If
                    If strfldSaleInTender Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = strfldSaleInTender
                    End If
                    If decfldSaleTaxTotal Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = decfldSaleTaxTotal
                    End If
                    ' The affected-row count returned by ExecuteNonQuery is discarded. If no row
                    ' has this fldSaleID, the call updates nothing and returns normally, with no
                    ' error.
                    cmdToExecute.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                ' This clause must stay before Catch ex As Exception because clauses are tested in
                ' order. The abort is logged and rethrown with Throw, which keeps its original
                ' stack trace instead of wrapping it.
                LogTimeTrace.Exception(ex)
                Throw
            Catch ex As Exception
                LogTimeTrace.Exception(ex)
                ' All other failures, including SqlException timeouts and constraint errors, reach
                ' the caller as ApplicationException. Callers that need the provider error must
                ' inspect InnerException, since the message only has ex.Message appended after the
                ' table prefix.
                Throw New ApplicationException("clsDbSALES.Update: Error updating record in table ""SALES"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' All members of this method are auto-generated. If you wish to make 
    ' modifications then please use a partial class outside of Database_Classes_Auto_Generated.
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal drRow As clsDrSALES)
        ' Same UPDATE as the first overload, but each value is read from the clsDrSALES row
        ' through its indexer with the FieldName constants. The values are assigned as returned,
        ' with no Nothing-to-DBNull mapping, so the row must already hold DBNull.Value for empty
        ' columns.
        Using LogTimeTrace As New modPerformance.TraceObject
            Try
                ' This text is repeated in three overloads. Adding or renaming a column means
                ' changing all three copies and their parameter lists together, or some overloads
                ' will fail with an undeclared or missing parameter.
                Const strSQL As String = _
                    "UPDATE [SALES]" & _
                    " SET [fldSaleDateTime] = @fldSaleDateTime" & _
                    ", [fldOperatorCode] = @fldOperatorCode" & _
                    ", [fldCustomerID] = @fldCustomerID" & _
                    ", [fldSaleMoneyReceived] = @fldSaleMoneyReceived" & _
                    ", [fldDiscountResonID] = @fldDiscountResonID" & _
                    ", [fldDiscountTypeID] = @fldDiscountTypeID" & _
                    ", [fldSaleDiscount] = @fldSaleDiscount" & _
                    ", [fldSaleInvoiceNumber] = @fldSaleInvoiceNumber" & _
                    ", [fldSaleMarkDown] = @fldSaleMarkDown" & _
                    ", [fldSaleComputerName] = @fldSaleComputerName" & _
                    ", [fldSaledHold] = @fldSaledHold" & _
                    ", [fldSaleHoldComment] = @fldSaleHoldComment" & _
                    ", [fldSalesShiftID] = @fldSalesShiftID" & _
                    ", [fldSaleGrandTotalEx] = @fldSaleGrandTotalEx" & _
                    ", [fldSalePostcode] = @fldSalePostcode" & _
                    ", [fldSaleComplete] = @fldSaleComplete" & _
                    ", [fldSaleInTender] = @fldSaleInTender" & _
                    ", [fldSaleTaxTotal] = @fldSaleTaxTotal" & _
                     " WHERE [fldSaleID] = @fldSaleID"

                ' Like the first overload, this command has no transaction, so it cannot run on a
                ' connection that has a pending local transaction.
                Using cmdToExecute As SqlCommand = (New SqlCommand(strSQL, scConnection))
                    cmdToExecute.CommandTimeout = 5
                    ' The key also comes from the row, so the row identifies itself. If the row's
                    ' fldSaleID value has been changed, the statement targets the new id and
                    ' leaves the old record untouched.
                    cmdToExecute.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = drRow(FieldNamefldSaleID)
                    cmdToExecute.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = drRow(FieldNamefldSaleDateTime)
                    ' Nullable columns such as fldOperatorCode rely on the row's stored value
                    ' being DBNull.Value. If the indexer returned Nothing here, SqlClient would
                    ' report the parameter as not supplied.
                    cmdToExecute.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                    cmdToExecute.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerID)
                    cmdToExecute.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = drRow(FieldNamefldSaleMoneyReceived)
                    cmdToExecute.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountResonID)
                    cmdToExecute.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountTypeID)
                    cmdToExecute.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = drRow(FieldNamefldSaleDiscount)
                    cmdToExecute.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleInvoiceNumber)
                    cmdToExecute.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = drRow(FieldNamefldSaleMarkDown)
                    cmdToExecute.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleComputerName)
                    cmdToExecute.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = drRow(FieldNamefldSaledHold)
                    cmdToExecute.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleHoldComment)
                    cmdToExecute.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow(FieldNamefldSalesShiftID)
                    cmdToExecute.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = drRow(FieldNamefldSaleGrandTotalEx)
                    cmdToExecute.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = drRow(FieldNamefldSalePostcode)
                    cmdToExecute.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = drRow(FieldNamefldSaleComplete)
                    cmdToExecute.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleInTender)
                    cmdToExecute.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = drRow(FieldNamefldSaleTaxTotal)
                    ' As in the other overloads, the row count is ignored, so a row whose key no
                    ' longer exists in SALES gives no signal to the caller.
                    cmdToExecute.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                LogTimeTrace.Exception(ex)
                Throw
            Catch ex As Exception
                LogTimeTrace.Exception(ex)
                Throw New ApplicationException("clsDbSALES.Update: Error updating record in table ""SALES"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' All members of this method are auto-generated. If you wish to make 
    ' modifications then please use a partial class outside of Database_Classes_Auto_Generated.
    Friend Shared Sub Update(ByVal scConnection As SqlConnection, ByVal lngfldSaleID As Long, ByVal ParamArray aspParams() As SqlParameter)
        ' A partial update: only the columns named by the caller's parameters are changed, and
        ' every other column keeps its stored value. Each parameter name, minus its leading @,
        ' must be exactly the column name. For example, "@fldSaleTaxTotal" yields
        ' "[fldSaleTaxTotal] = @fldSaleTaxTotal".
        Using LogTimeTrace As New modPerformance.TraceObject
            ' strSets collects one "[column] = @param" fragment per parameter, in the order the
            ' caller passed them, for joining into the SET clause.
            Dim strSets As List(Of String) = New List(Of String)
            Try
                ' An empty ParamArray leaves strSets empty. The SQL then reads "UPDATE [SALES] SET
                ' WHERE ...", which the server rejects as a syntax error, and that error is
                ' wrapped below.
                For Each spParam As SqlParameter In aspParams
                    ' This check sits inside the Try, so a name without a leading @ also reaches
                    ' the caller wrapped as "clsDbSALES.Update: Error updating record..." rather
                    ' than as this bare message.
                    If Not spParam.ParameterName.StartsWith("@") Then Throw New ApplicationException("Parameter name missing leading '@'. Parameter: " & spParam.ParameterName)
                    ' TrimStart removes every leading @, not just one, while the right-hand side
                    ' keeps the name exactly as given. A name like "@@x" would therefore become
                    ' "[x] = @@x".
                    strSets.Add("[" & spParam.ParameterName.TrimStart(New Char() {"@"c}) & "] = " & spParam.ParameterName)
                Next

                ' Column names are taken verbatim from the parameter names, so the caller's
                ' spelling decides which columns are touched. A name that is not a SALES column
                ' fails on the server.
                Dim strSQL As String = _
                    "UPDATE [SALES] SET " & _
                    String.Join(", ", strSets.ToArray) & _
                    " WHERE [fldSaleID] = @fldSaleID"

                Using cmdToExecute As SqlCommand = (New SqlCommand(strSQL, scConnection))
                    cmdToExecute.CommandTimeout = 5
                    ' @fldSaleID is added here for the WHERE clause. The caller's parameters
                    ' therefore must not include @fldSaleID, or the command would carry that name
                    ' twice.
                    cmdToExecute.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = lngfldSaleID
                    ' AddRange attaches the caller's SqlParameter objects themselves, not copies.
                    ' A SqlParameter can belong to only one parameter collection, so passing the
                    ' same objects to a second command while this one still holds them raises
                    ' ArgumentException.
                    cmdToExecute.Parameters.AddRange(aspParams)
                    ' This command also has no transaction, so on a connection with a pending
                    ' local transaction this overload fails like the first two.
                    cmdToExecute.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                LogTimeTrace.Exception(ex)
                Throw
            Catch ex As Exception
                LogTimeTrace.Exception(ex)
                ' The wrapping matches the other overloads, so a caller gets the same exception
                ' type whether the failure came from name validation, SQL syntax or the server.
                Throw New ApplicationException("clsDbSALES.Update: Error updating record in table ""SALES"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    ' All members of this method are auto-generated. If you wish to make 
    ' modifications then please use a partial class outside of Database_Classes_Auto_Generated.
    Friend Shared Sub Update( _
                ByVal scConnection As SqlConnection, _
                ByVal stTransaction As SqlTransaction, _
                ByVal lngfldSaleID As Long, _
                ByVal dtfldSaleDateTime As Date, _
                ByVal shtfldOperatorCode As Nullable(Of Short), _
                ByVal lngfldCustomerID As Long, _
                ByVal decfldSaleMoneyReceived As Nullable(Of Decimal), _
                ByVal lngfldDiscountResonID As Nullable(Of Long), _
                ByVal lngfldDiscountTypeID As Nullable(Of Long), _
                ByVal decfldSaleDiscount As Nullable(Of Decimal), _
                ByVal strfldSaleInvoiceNumber As String, _
                ByVal decfldSaleMarkDown As Nullable(Of Decimal), _
                ByVal strfldSaleComputerName As String, _
                ByVal blnfldSaledHold As Nullable(Of Boolean), _
                ByVal strfldSaleHoldComment As String, _
                ByVal lngfldSalesShiftID As Nullable(Of Long), _
                ByVal decfldSaleGrandTotalEx As Nullable(Of Decimal), _
                ByVal strfldSalePostcode As String, _
                ByVal blnfldSaleComplete As Nullable(Of Boolean), _
                ByVal strfldSaleInTender As String, _
                ByVal decfldSaleTaxTotal As Nullable(Of Decimal) _
            )
        ' Same full-column update as the first overload, but executed inside the caller's
        ' transaction. The transaction must belong to scConnection. Commit or rollback stays with
        ' the caller: on failure this method only logs and rethrows, so the transaction is left
        ' open for the caller to roll back.
        Using LogTimeTrace As New modPerformance.TraceObject
            Try
                ' This is the third copy of the UPDATE text. It must match the other two, since
                ' all three bind the same named parameters.
                Const strSQL As String = _
                    "UPDATE [SALES]" & _
                    " SET [fldSaleDateTime] = @fldSaleDateTime" & _
                    ", [fldOperatorCode] = @fldOperatorCode" & _
                    ", [fldCustomerID] = @fldCustomerID" & _
                    ", [fldSaleMoneyReceived] = @fldSaleMoneyReceived" & _
                    ", [fldDiscountResonID] = @fldDiscountResonID" & _
                    ", [fldDiscountTypeID] = @fldDiscountTypeID" & _
                    ", [fldSaleDiscount] = @fldSaleDiscount" & _
                    ", [fldSaleInvoiceNumber] = @fldSaleInvoiceNumber" & _
                    ", [fldSaleMarkDown] = @fldSaleMarkDown" & _
                    ", [fldSaleComputerName] = @fldSaleComputerName" & _
                    ", [fldSaledHold] = @fldSaledHold" & _
                    ", [fldSaleHoldComment] = @fldSaleHoldComment" & _
                    ", [fldSalesShiftID] = @fldSalesShiftID" & _
                    ", [fldSaleGrandTotalEx] = @fldSaleGrandTotalEx" & _
                    ", [fldSalePostcode] = @fldSalePostcode" & _
                    ", [fldSaleComplete] = @fldSaleComplete" & _
                    ", [fldSaleInTender] = @fldSaleInTender" & _
                    ", [fldSaleTaxTotal] = @fldSaleTaxTotal" & _
                     " WHERE [fldSaleID] = @fldSaleID"
                ' The three-argument constructor enlists the command in stTransaction. This is
                ' what lets it run on a connection that has a pending local transaction, and it
                ' means the change is visible to other sessions only after the caller commits.
                Using cmdToExecute As SqlCommand = (New SqlCommand(strSQL, scConnection, stTransaction))
                    cmdToExecute.CommandTimeout = 5
                    ' Parameter handling from here to ExecuteNonQuery matches the first overload.
                    ' Nothing becomes DBNull.Value, and non-nullable keys and the date are always
                    ' sent.
                    cmdToExecute.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = lngfldSaleID
                    cmdToExecute.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = dtfldSaleDateTime
                    ' Keep this null mapping in step with the first overload. If one copy wrote
                    ' DBNull and the other sent Nothing, the same call would succeed in one
                    ' overload and fail as "parameter not supplied" in the other.
                    If shtfldOperatorCode Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    End If
                    cmdToExecute.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID
                    If decfldSaleMoneyReceived Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = decfldSaleMoneyReceived
                    End If
                    If lngfldDiscountResonID Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
                    End If
                    If lngfldDiscountTypeID Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = lngfldDiscountTypeID
                    End If
                    If decfldSaleDiscount Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = decfldSaleDiscount
                    End If
                    If strfldSaleInvoiceNumber Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = strfldSaleInvoiceNumber
                    End If
                    If decfldSaleMarkDown Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = decfldSaleMarkDown
                    End If
                    If strfldSaleComputerName Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = strfldSaleComputerName
                    End If
                    If blnfldSaledHold Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = blnfldSaledHold
                    End If
                    If strfldSaleHoldComment Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = strfldSaleHoldComment
                    End If
                    If lngfldSalesShiftID Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
                    End If
                    If decfldSaleGrandTotalEx Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = decfldSaleGrandTotalEx
                    End If
                    If strfldSalePostcode Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = strfldSalePostcode
                    End If
                    If blnfldSaleComplete Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = blnfldSaleComplete
                    End If
                    If strfldSaleInTender Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = strfldSaleInTender
                    End If
                    If decfldSaleTaxTotal Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = decfldSaleTaxTotal
                    End If
                    ' Inside a transaction, a 5-second timeout here raises a SqlException while
                    ' the transaction is still pending. The caller must then roll back before
                    ' reusing scConnection.
                    cmdToExecute.ExecuteNonQuery()
                End Using
            Catch ex As System.Threading.ThreadAbortException
                LogTimeTrace.Exception(ex)
                Throw
            Catch ex As Exception
                LogTimeTrace.Exception(ex)
                ' The transaction is not touched on the way out. The wrapped exception reaches the
                ' caller with stTransaction still pending, so the caller's own error handling must
                ' decide whether to roll it back.
                Throw New ApplicationException("clsDbSALES.Update: Error updating record in table ""SALES"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

End Class

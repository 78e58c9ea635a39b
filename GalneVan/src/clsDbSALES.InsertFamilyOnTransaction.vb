' Writes one row into the SALES table over an already-open SqlConnection, in four variants that
' differ in where the column values come from and in who supplies the fldSaleID key.
' InsertManualKeys and InsertAutoKeys read every column from a clsDrSALES row, while the two
' Insert overloads take each column as a typed argument and turn missing values into DBNull
' themselves. The variants that leave fldSaleID out of the INSERT then run SELECT @@Identity on
' the same connection and transaction, and either return that value or write it back into the row.
' Every variant wraps its work in a modPerformance.TraceObject, sets a five-second command
' timeout, rethrows ThreadAbortException unchanged and wraps any other failure in an
' ApplicationException that keeps the original as InnerException.
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports GalneVan.clsFlags
Imports System.Transactions
Imports DatabaseUpgrade.clsDatabaseVersionUpgrader
Imports System.Threading

Partial Public NotInheritable Class clsDbSALES

    ''' <summary>
    ''' Inserts a row that already has its own fldSaleID, taking all nineteen column values straight
    ''' from drRow. The command is given no SqlTransaction, so it runs on scConnection alone. If a
    ''' local SqlTransaction is open on that connection, SqlClient refuses the command with
    ''' InvalidOperationException, which is then wrapped below. The connection must already be open,
    ''' because nothing here opens or closes it.
    ''' </summary>
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrSALES)

        ' The TraceObject is created outside the Try so it is still in scope in both Catch blocks
        ' and is disposed only after they have run, even when they throw.
        Using ot As New modPerformance.TraceObject
            Try

                ' The column list and the VALUES list must keep the same order and count. Each
                ' placeholder is bound by name below, so adding a column means editing both lists
                ' and adding a matching Parameters.Add.
                Const strSQL As String = _
                    "INSERT INTO [SALES] ([fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID]," & _
                        " [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount]," & _
                        " [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment]," & _
                        " [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete]," & _
                        " [fldSaleInTender], [fldSaleTaxTotal])" & _
                    " VALUES (@fldSaleID, @fldSaleDateTime, @fldOperatorCode, @fldCustomerID," & _
                        " @fldSaleMoneyReceived, @fldDiscountResonID, @fldDiscountTypeID, @fldSaleDiscount," & _
                        " @fldSaleInvoiceNumber, @fldSaleMarkDown, @fldSaleComputerName, @fldSaledHold, @fldSaleHoldComment," & _
                        " @fldSalesShiftID, @fldSaleGrandTotalEx, @fldSalePostcode, @fldSaleComplete," & _
                        " @fldSaleInTender, @fldSaleTaxTotal)"

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection)
                    ' CommandTimeout is in seconds. If the server has not finished within five
                    ' seconds, SqlClient raises a SqlException, which reaches the general Catch
                    ' and is reported as an insert failure.
                    cmdToExecute.CommandTimeout = 5
                    ' No null check is made here, unlike the Insert overloads, so drRow's indexer
                    ' must already yield DBNull.Value for empty columns. A parameter whose Value
                    ' is Nothing counts as not supplied, and the server would reject the whole
                    ' statement. The SqlDbType fixes the server type, for example BigInt for ids
                    ' and Money for amounts.
                    cmdToExecute.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = drRow(FieldNamefldSaleID)
                    cmdToExecute.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = drRow(FieldNamefldSaleDateTime)
                    cmdToExecute.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow(FieldNamefldOperatorCode)
                    cmdToExecute.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = drRow(FieldNamefldCustomerID)
                    cmdToExecute.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = drRow(FieldNamefldSaleMoneyReceived)
                    cmdToExecute.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountResonID)
                    cmdToExecute.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = drRow(FieldNamefldDiscountTypeID)
                    cmdToExecute.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = drRow(FieldNamefldSaleDiscount)
                    cmdToExecute.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleInvoiceNumber)
                    cmdToExecute.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = drRow(FieldNamefldSaleMarkDown)
                    cmdToExecute.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleComputerName)
                    ' Bit columns take a Boolean: True is sent as 1 and False as 0.
                    cmdToExecute.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = drRow(FieldNamefldSaledHold)
                    cmdToExecute.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleHoldComment)
                    cmdToExecute.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow(FieldNamefldSalesShiftID)
                    cmdToExecute.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = drRow(FieldNamefldSaleGrandTotalEx)
                    cmdToExecute.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = drRow(FieldNamefldSalePostcode)
                    cmdToExecute.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = drRow(FieldNamefldSaleComplete)
                    cmdToExecute.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = drRow(FieldNamefldSaleInTender)
                    cmdToExecute.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = drRow(FieldNamefldSaleTaxTotal)

                    ' The affected-row count returned by ExecuteNonQuery is discarded, so success
                    ' is judged only by the absence of an exception.
                    cmdToExecute.ExecuteNonQuery()
                End Using

            Catch ex1 As ThreadAbortException
                ' ThreadAbortException is caught first so that a thread abort is logged through ot
                ' and rethrown with its original type, instead of being wrapped by the general
                ' handler below.
                ot.Exception(ex1)
                Throw

            Catch ex2 As Exception
                ' Any other failure, such as a constraint violation, a timeout or a failed type
                ' conversion, is logged and rethrown as ApplicationException. The message prefixes
                ' the table name, and InnerException keeps the original exception for callers that
                ' need the SqlException details.
                ot.Exception(ex2)
                Throw New ApplicationException("clsDbSALES.Insert: Error inserting record to table ""SALES"": " & ex2.Message, ex2)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Inserts a row, lets the database assign fldSaleID and returns the new key. The two
    ''' non-nullable arguments, dtfldSaleDateTime and lngfldCustomerID, are always sent as values.
    ''' Every Nullable or String argument becomes SQL NULL when it holds nothing. Both commands
    ''' carry stTransaction, so the insert and the identity read belong to the caller's transaction,
    ''' and a rollback by the caller removes the row.
    ''' </summary>
    Friend Shared Function Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal dtfldSaleDateTime As Date, ByVal shtfldOperatorCode As Short?, ByVal lngfldCustomerID As Long, ByVal decfldSaleMoneyReceived As Decimal?, ByVal lngfldDiscountResonID As Long?, ByVal lngfldDiscountTypeID As Long?, ByVal decfldSaleDiscount As Decimal?, ByVal strfldSaleInvoiceNumber As String, ByVal decfldSaleMarkDown As Decimal?, ByVal strfldSaleComputerName As String, ByVal blnfldSaledHold As Boolean?, ByVal strfldSaleHoldComment As String, ByVal lngfldSalesShiftID As Long?, ByVal decfldSaleGrandTotalEx As Decimal?, ByVal strfldSalePostcode As String, ByVal blnfldSaleComplete As Boolean?, ByVal strfldSaleInTender As String, ByVal decfldSaleTaxTotal As Decimal?) As Long

        Using ot As New modPerformance.TraceObject
            Try

                ' fldSaleID is left out, so the key is produced by the database, and the SELECT
                ' @@Identity step below reads it back.
                Const strSQL As String = _
                    "INSERT INTO [SALES] ([fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived]," & _
                        " [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber]," & _
                        " [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID]," & _
                        " [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal])" & _
                    " VALUES (@fldSaleDateTime, @fldOperatorCode, @fldCustomerID, @fldSaleMoneyReceived," & _
                        " @fldDiscountResonID, @fldDiscountTypeID, @fldSaleDiscount, @fldSaleInvoiceNumber," & _
                        " @fldSaleMarkDown, @fldSaleComputerName, @fldSaledHold, @fldSaleHoldComment, @fldSalesShiftID," & _
                        " @fldSaleGrandTotalEx, @fldSalePostcode, @fldSaleComplete, @fldSaleInTender, @fldSaleTaxTotal)"

                ' stTransaction must be the transaction currently open on scConnection. When a
                ' local transaction is active, SqlClient will not run a command that does not
                ' carry it.
                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 5
                    ' A Date below the range of SQL datetime, such as an unset Date, fails at
                    ' execution and is wrapped by the general handler.
                    cmdToExecute.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = dtfldSaleDateTime

                    ' Each optional column follows the same pattern. An empty Nullable is mapped
                    ' to DBNull.Value explicitly, because a parameter whose Value is Nothing is
                    ' treated as not supplied and the INSERT would fail. For example,
                    ' shtfldOperatorCode = Nothing sends @fldOperatorCode as NULL, while 12 sends
                    ' 12 as smallint.
                    If Not (shtfldOperatorCode.HasValue) Then
                        cmdToExecute.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    End If
                    ' lngfldCustomerID is a plain Long, so this method never writes NULL into
                    ' fldCustomerID.
                    cmdToExecute.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID
                    If Not (decfldSaleMoneyReceived.HasValue) Then
                        cmdToExecute.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = decfldSaleMoneyReceived
                    End If
                    If Not (lngfldDiscountResonID.HasValue) Then
                        cmdToExecute.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
                    End If
                    If Not (lngfldDiscountTypeID.HasValue) Then
                        cmdToExecute.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = lngfldDiscountTypeID
                    End If
                    If Not (decfldSaleDiscount.HasValue) Then
                        cmdToExecute.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = decfldSaleDiscount
                    End If
                    ' Strings are tested only for Nothing. An empty string "" is sent as an empty
                    ' varchar, not as NULL. No Size is set, so SqlClient takes the varchar length
                    ' from the value itself.
                    If strfldSaleInvoiceNumber Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = strfldSaleInvoiceNumber
                    End If
                    If Not (decfldSaleMarkDown.HasValue) Then
                        cmdToExecute.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = decfldSaleMarkDown
                    End If
                    If strfldSaleComputerName Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = strfldSaleComputerName
                    End If
                    ' A Boolean? maps to bit: True is sent as 1, False as 0, and no value as NULL.
                    If Not (blnfldSaledHold.HasValue) Then
                        cmdToExecute.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = blnfldSaledHold
                    End If
                    If strfldSaleHoldComment Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = strfldSaleHoldComment
                    End If
                    If Not (lngfldSalesShiftID.HasValue) Then
                        cmdToExecute.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
                    End If
                    If Not (decfldSaleGrandTotalEx.HasValue) Then
                        cmdToExecute.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = decfldSaleGrandTotalEx
                    End If
                    If strfldSalePostcode Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = strfldSalePostcode
                    End If
                    If Not (blnfldSaleComplete.HasValue) Then
                        cmdToExecute.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = blnfldSaleComplete
                    End If
                    If strfldSaleInTender Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = strfldSaleInTender
                    End If
                    ' This is the last parameter bound. All eighteen placeholders in strSQL must
                    ' have a matching Add by this point, or the server reports a missing
                    ' parameter.
                    If Not (decfldSaleTaxTotal.HasValue) Then
                        cmdToExecute.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = decfldSaleTaxTotal
                    End If

                    ' This must run before the identity query below, on the same connection,
                    ' because @@Identity reports the last identity value generated in this
                    ' session.
                    cmdToExecute.ExecuteNonQuery()
                End Using
                ' @@Identity returns the last identity value created in this connection's session,
                ' in any scope. It therefore has to be read immediately after the INSERT, before
                ' anything else inserts on scConnection.
                Using cmdToExecute As SqlCommand = New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 5
                    ' @@Identity arrives as a numeric value boxed as Decimal, and CLng converts
                    ' it. For example, a new key of 1042 comes back as 1042D and is returned as
                    ' 1042L. If no identity was generated, the result is DBNull, CLng throws, and
                    ' the general handler wraps that error.
                    Return CLng(cmdToExecute.ExecuteScalar())
                End Using

            Catch ex1 As ThreadAbortException
                ' A thread abort is logged and rethrown unchanged, as in InsertManualKeys.
                ot.Exception(ex1)
                Throw

            Catch ex2 As Exception
                ' Failures of either the INSERT or the identity read end up here. InnerException
                ' holds the original exception, so the caller can still tell the two apart.
                ot.Exception(ex2)
                Throw New ApplicationException("clsDbSALES.Insert: Error inserting record to table ""SALES"": " & ex2.Message, ex2)
            End Try
        End Using

    End Function


    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal lngfldSaleID As Long, ByVal dtfldSaleDateTime As Date, ByVal shtfldOperatorCode As Short?, ByVal lngfldCustomerID As Long, ByVal decfldSaleMoneyReceived As Decimal?, ByVal lngfldDiscountResonID As Long?, ByVal lngfldDiscountTypeID As Long?, ByVal decfldSaleDiscount As Decimal?, ByVal strfldSaleInvoiceNumber As String, ByVal decfldSaleMarkDown As Decimal?, ByVal strfldSaleComputerName As String, ByVal blnfldSaledHold As Boolean?, ByVal strfldSaleHoldComment As String, ByVal lngfldSalesShiftID As Long?, ByVal decfldSaleGrandTotalEx As Decimal?, ByVal strfldSalePostcode As String, ByVal blnfldSaleComplete As Boolean?, ByVal strfldSaleInTender As String, ByVal decfldSaleTaxTotal As Decimal?)

        Using ot As New modPerformance.TraceObject
            Try

                ' These are the same nineteen columns as InsertManualKeys, but the values come
                ' from arguments rather than from a row.
                Const strSQL As String = _
                    "INSERT INTO [SALES] ([fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID]," & _
                        " [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount]," & _
                        " [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment]," & _
                        " [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete]," & _
                        " [fldSaleInTender], [fldSaleTaxTotal])" & _
                    " VALUES (@fldSaleID, @fldSaleDateTime, @fldOperatorCode, @fldCustomerID," & _
                        " @fldSaleMoneyReceived, @fldDiscountResonID, @fldDiscountTypeID, @fldSaleDiscount," & _
                        " @fldSaleInvoiceNumber, @fldSaleMarkDown, @fldSaleComputerName, @fldSaledHold, @fldSaleHoldComment," & _
                        " @fldSalesShiftID, @fldSaleGrandTotalEx, @fldSalePostcode, @fldSaleComplete," & _
                        " @fldSaleInTender, @fldSaleTaxTotal)"

                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 5
                    ' lngfldSaleID is a plain Long and is sent exactly as given. No identity read
                    ' follows, so the caller already knows the row's key.
                    cmdToExecute.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = lngfldSaleID
                    cmdToExecute.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = dtfldSaleDateTime

                    If Not (shtfldOperatorCode.HasValue) Then
                        cmdToExecute.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    End If
                    ' As in the Function overload, fldCustomerID is always a real value here and
                    ' never NULL.
                    cmdToExecute.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID
                    If Not (decfldSaleMoneyReceived.HasValue) Then
                        cmdToExecute.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = decfldSaleMoneyReceived
                    End If
                    If Not (lngfldDiscountResonID.HasValue) Then
                        cmdToExecute.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
                    End If
                    If Not (lngfldDiscountTypeID.HasValue) Then
                        cmdToExecute.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = lngfldDiscountTypeID
                    End If
                    If Not (decfldSaleDiscount.HasValue) Then
                        cmdToExecute.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = decfldSaleDiscount
                    End If
                    If strfldSaleInvoiceNumber Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = strfldSaleInvoiceNumber
                    End If
                    If Not (decfldSaleMarkDown.HasValue) Then
                        cmdToExecute.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = decfldSaleMarkDown
                    End If
                    If strfldSaleComputerName Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = strfldSaleComputerName
                    End If
                    If Not (blnfldSaledHold.HasValue) Then
                        cmdToExecute.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = blnfldSaledHold
                    End If
                    ' Only Nothing produces NULL. An empty comment string is stored as an empty
                    ' varchar.
                    If strfldSaleHoldComment Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = strfldSaleHoldComment
                    End If
                    If Not (lngfldSalesShiftID.HasValue) Then
                        cmdToExecute.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
                    End If
                    If Not (decfldSaleGrandTotalEx.HasValue) Then
                        cmdToExecute.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = decfldSaleGrandTotalEx
                    End If
                    If strfldSalePostcode Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = strfldSalePostcode
                    End If
                    If Not (blnfldSaleComplete.HasValue) Then
                        cmdToExecute.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = blnfldSaleComplete
                    End If
                    If strfldSaleInTender Is Nothing Then
                        cmdToExecute.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = strfldSaleInTender
                    End If
                    If Not (decfldSaleTaxTotal.HasValue) Then
                        cmdToExecute.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = DBNull.Value
                    Else
                        cmdToExecute.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = decfldSaleTaxTotal
                    End If

                    ' No @@Identity query follows, unlike the Function overload, because the key
                    ' was supplied by the caller.
                    cmdToExecute.ExecuteNonQuery()
                End Using
            Catch ex1 As ThreadAbortException
                ' A thread abort is logged and rethrown with its original type, not wrapped.
                ot.Exception(ex1)
                Throw

            Catch ex2 As Exception
                ' Any other error is logged and wrapped with the original kept as InnerException,
                ' matching the other variants.
                ot.Exception(ex2)
                Throw New ApplicationException("clsDbSALES.Insert: Error inserting record to table ""SALES"": " & ex2.Message, ex2)
            End Try
        End Using

    End Sub

    ''' <summary>
    ''' Inserts drRow inside stTransaction without its fldSaleID, then writes the database-assigned
    ''' key back into drRow. After a successful call, the row object carries the same key as the
    ''' table row. The row's previous fldSaleID value is neither sent nor checked before it is
    ''' overwritten.
    ''' </summary>
    Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal stTransaction As SqlTransaction, ByVal drRow As clsDrSALES)

        Using ot As New modPerformance.TraceObject
            Try

                ' The column list matches the Insert function's list, so the identity read below
                ' depends on fldSaleID being omitted here.
                Const strSQL As String = _
                    "INSERT INTO [SALES] ([fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived]," & _
                        " [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber]," & _
                        " [fldSaleMarkDown], [fldSaleComputerName], [fldSaledHold], [fldSaleHoldComment], [fldSalesShiftID]," & _
                        " [fldSaleGrandTotalEx], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal])" & _
                    " VALUES (@fldSaleDateTime, @fldOperatorCode, @fldCustomerID, @fldSaleMoneyReceived," & _
                        " @fldDiscountResonID, @fldDiscountTypeID, @fldSaleDiscount, @fldSaleInvoiceNumber," & _
                        " @fldSaleMarkDown, @fldSaleComputerName, @fldSaledHold, @fldSaleHoldComment, @fldSalesShiftID," & _
                        " @fldSaleGrandTotalEx, @fldSalePostcode, @fldSaleComplete, @fldSaleInTender, @fldSaleTaxTotal)"

                ' This mirrors InsertManualKeys, except that the command carries stTransaction and
                ' @fldSaleID is absent.
                Using cmdToExecute As SqlCommand = New SqlCommand(strSQL, scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 5
                    ' Row values go through without null mapping, so empty columns must already
                    ' hold DBNull in drRow. Otherwise the parameter counts as missing and the
                    ' INSERT fails.
                    cmdToExecute.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = drRow(FieldNamefldSaleDateTime)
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

                    ' The INSERT has to finish before the identity read. Running both on the same
                    ' connection and transaction is what lets the SELECT see the value this
                    ' statement produced.
                    cmdToExecute.ExecuteNonQuery()
                End Using

                ' This reads the identity value generated by the INSERT just above, for the same
                ' reason as in the Insert function.
                Using cmdToExecute As SqlCommand = New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    cmdToExecute.CommandTimeout = 5
                    ' The ExecuteScalar result is stored exactly as returned, boxed as Decimal or
                    ' DBNull, so any conversion to the key's type is left to the clsDrSALES
                    ' indexer. If this step fails after the INSERT succeeded, the inserted row
                    ' remains in the open transaction while drRow keeps its old key. Only the
                    ' caller's rollback of stTransaction removes that row.
                    drRow(FieldNamefldSaleID) = cmdToExecute.ExecuteScalar()
                End Using
            Catch ex1 As ThreadAbortException
                ' A thread abort is logged and rethrown unchanged, so it is not reported as an
                ' insert error.
                ot.Exception(ex1)
                Throw

            Catch ex2 As Exception
                ' The message names InsertAutoKeys, so log entries and exception text from this
                ' path can be told apart from the Insert overloads.
                ot.Exception(ex2)
                Throw New ApplicationException("clsDbSALES.InsertAutoKeys: Error inserting record to table ""SALES"": " & ex2.Message, ex2)
            End Try
        End Using

    End Sub


End Class

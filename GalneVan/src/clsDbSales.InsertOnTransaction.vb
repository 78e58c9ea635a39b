' Writes one row into the Sales table inside a connection and transaction the caller supplies, in
' two overloads. The Function lets the database assign fldSaleID and reads it back with SELECT
' @@Identity; the Sub writes a fldSaleID the caller chooses. Both build the same parameterised
' INSERT, and each nullable argument without a value, or each string that is Nothing, becomes
' DBNull so the column receives SQL NULL. Every statement runs in stTransaction with a 60-second
' timeout, and neither method commits, rolls back or closes anything, so the caller decides the
' outcome of the transaction. Failures go to a TraceObject and are rethrown: thread aborts
' unchanged, all others wrapped in ApplicationException with the original kept as InnerException.
Option Explicit On
Option Infer Off

Imports System.Data.SqlClient
Imports BradaNor

Partial Public NotInheritable Class clsDbSales

#Region " Insert record of fields except fldSaleID "

    ''' <summary>
    ''' Insert record to table "Sales". Returned value is the new fldSaleID.
    ''' </summary>
    ''' <returns>New fldSaleID.</returns>
    Friend Shared Function Insert(scConnection As SqlConnection, stTransaction As SqlTransaction, dtfldSaleDateTime As Date, shtfldOperatorCode As Short?, lngfldCustomerID As Long, decfldSaleMoneyReceived As Decimal, lngfldDiscountResonID As Long?, lngfldDiscountTypeID As Long?, decfldSaleDiscount As Decimal?, strfldSaleInvoiceNumber As String, decfldSaleMarkDown As Decimal?, strfldSaleComputerName As String, lngfldSalesShiftID As Long?, decfldSaleGrandTotalEx As Decimal?, strfldSaleHoldComment As String, blnfldSaledHold As Boolean?, strfldSalePostcode As String, blnfldSaleComplete As Boolean?, strfldSaleInTender As String, decfldSaleTaxTotal As Decimal?, blnfldSaleExported As Boolean?, strSaleNotes As String, dtSaleInTenderTimestampUtc As Date?, guidTableID As Guid?, guidLoyaltyCardID As Guid?, strLastExportError As String, intSmsOrderID As Integer?) As Long

        ' The trace object lives for the whole call. Using disposes it on every exit path, whether
        ' the insert returns normally or one of the Catch blocks rethrows.
        Using oPerformance As New modPerformance.TraceObject
            ' This is assigned only after both commands succeed. Any failure leaves the Try
            ' through a Throw, so the Return below is reached only with the value read from
            ' @@Identity.
            Dim lngReturnValue As Long

            'Prepare Insert Command 
            Try

                Dim strSqlCommand As String
                ' Columns and @-placeholders are listed in the same order, 25 of each, and
                ' fldSaleID is left out because the new key is read back afterwards. No value is
                ' pasted into this text; values travel as parameters. Adding a column therefore
                ' means adding it to both lists and adding a Parameters.Add below with exactly the
                ' same placeholder name.
                strSqlCommand = "INSERT INTO [Sales] (" & _
                                "[fldSaleDateTime], " & _
                                "[fldOperatorCode], " & _
                                "[fldCustomerID], " & _
                                "[fldSaleMoneyReceived], " & _
                                "[fldDiscountResonID], " & _
                                "[fldDiscountTypeID], " & _
                                "[fldSaleDiscount], " & _
                                "[fldSaleInvoiceNumber], " & _
                                "[fldSaleMarkDown], " & _
                                "[fldSaleComputerName], " & _
                                "[fldSalesShiftID], " & _
                                "[fldSaleGrandTotalEx], " & _
                                "[fldSaleHoldComment], " & _
                                "[fldSaledHold], " & _
                                "[fldSalePostcode], " & _
                                "[fldSaleComplete], " & _
                                "[fldSaleInTender], " & _
                                "[fldSaleTaxTotal], " & _
                                "[fldSaleExported], " & _
                                "[SaleNotes], " & _
                                "[SaleInTenderTimestampUtc], " & _
                                "[TableID], " & _
                                "[LoyaltyCardID], " & _
                                "[LastExportError], " & _
                                "[SmsOrderID]) " & _
                        "VALUES (" & _
                                "@fldSaleDateTime, " & _
                                "@fldOperatorCode, " & _
                                "@fldCustomerID, " & _
                                "@fldSaleMoneyReceived, " & _
                                "@fldDiscountResonID, " & _
                                "@fldDiscountTypeID, " & _
                                "@fldSaleDiscount, " & _
                                "@fldSaleInvoiceNumber, " & _
                                "@fldSaleMarkDown, " & _
                                "@fldSaleComputerName, " & _
                                "@fldSalesShiftID, " & _
                                "@fldSaleGrandTotalEx, " & _
                                "@fldSaleHoldComment, " & _
                                "@fldSaledHold, " & _
                                "@fldSalePostcode, " & _
                                "@fldSaleComplete, " & _
                                "@fldSaleInTender, " & _
                                "@fldSaleTaxTotal, " & _
                                "@fldSaleExported, " & _
                                "@SaleNotes, " & _
                                "@SaleInTenderTimestampUtc, " & _
                                "@TableID, " & _
                                "@LoyaltyCardID, " & _
                                "@LastExportError, " & _
                                "@SmsOrderID)"

                'Execute Insert Command 
                Using scInsertCommand As New SqlCommand(strSqlCommand, scConnection, stTransaction)

                    ' This limit is in seconds. If the statement runs longer, SqlClient raises a
                    ' timeout SqlException, which the general Catch logs and wraps.
                    scInsertCommand.CommandTimeout = 60
                    ' The legacy DateTime type rounds times in steps of about 3 ms and cannot hold
                    ' the earliest .NET Date values, so an unset Date (Date.MinValue) fails on
                    ' execute. The Date argument is not nullable, so this column has no NULL path
                    ' here.
                    scInsertCommand.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = dtfldSaleDateTime
                    ' For a Nullable argument, Is Nothing is true when it has no value, and that
                    ' case sends DBNull.Value so the column gets SQL NULL. Otherwise the boxed
                    ' Short is sent; for example, 7 arrives as SmallInt 7. Each parameter is added
                    ' in exactly one branch, so every name appears once in the collection.
                    If shtfldOperatorCode Is Nothing Then
                        scInsertCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = DBNull.Value
                    Else
                        scInsertCommand.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    End If
                    ' Customer ID and money received are non-nullable arguments, so they are
                    ' always sent as values. This method cannot store NULL in either of these two
                    ' columns.
                    scInsertCommand.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID
                    ' Money keeps four decimal places, so a Decimal with more fraction digits is
                    ' not stored exactly. A value outside Money's range fails when the command
                    ' executes.
                    scInsertCommand.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = decfldSaleMoneyReceived
                    ' The BigInt IDs follow the same pattern: a Long? without a value becomes
                    ' NULL, and any other value is sent as a 64-bit integer.
                    If lngfldDiscountResonID Is Nothing Then
                        scInsertCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scInsertCommand.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
                    End If

                    If lngfldDiscountTypeID Is Nothing Then
                        scInsertCommand.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scInsertCommand.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = lngfldDiscountTypeID
                    End If
                    ' The nullable Money columns combine both rules: no value gives NULL, and a
                    ' value is limited to four decimal places as described for
                    ' fldSaleMoneyReceived.
                    If decfldSaleDiscount Is Nothing Then
                        scInsertCommand.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scInsertCommand.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = decfldSaleDiscount
                    End If
                    ' Strings are checked against Nothing only. A zero-length string is not
                    ' Nothing, so it is stored as a zero-length VarChar rather than NULL. No Size
                    ' is set, so SqlClient sizes the parameter from the string's length. VarChar
                    ' is non-Unicode, so characters outside the server's code page may not
                    ' survive.
                    If strfldSaleInvoiceNumber Is Nothing Then
                        scInsertCommand.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scInsertCommand.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = strfldSaleInvoiceNumber
                    End If
                    If decfldSaleMarkDown Is Nothing Then
                        scInsertCommand.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scInsertCommand.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = decfldSaleMarkDown
                    End If
                    If strfldSaleComputerName Is Nothing Then
                        scInsertCommand.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scInsertCommand.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = strfldSaleComputerName
                    End If
                    ' The shift ID is nullable like the discount IDs, so a sale can be written
                    ' without any shift.
                    If lngfldSalesShiftID Is Nothing Then
                        scInsertCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        scInsertCommand.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
                    End If
                    If decfldSaleGrandTotalEx Is Nothing Then
                        scInsertCommand.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scInsertCommand.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = decfldSaleGrandTotalEx
                    End If
                    If strfldSaleHoldComment Is Nothing Then
                        scInsertCommand.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scInsertCommand.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = strfldSaleHoldComment
                    End If
                    ' A Bit column takes the Boolean's value: True is stored as 1, False as 0, and
                    ' a Boolean? without a value as NULL.
                    If blnfldSaledHold Is Nothing Then
                        scInsertCommand.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scInsertCommand.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = blnfldSaledHold
                    End If
                    ' The postcode is sent as given, with no trimming or format check here. An
                    ' oversized string is rejected by the server when the insert executes, not by
                    ' this method.
                    If strfldSalePostcode Is Nothing Then
                        scInsertCommand.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scInsertCommand.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = strfldSalePostcode
                    End If
                    ' The completion and hold flags are independent Boolean? arguments. Nothing
                    ' here checks them against each other, so any combination, including NULL,
                    ' reaches the table.
                    If blnfldSaleComplete Is Nothing Then
                        scInsertCommand.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scInsertCommand.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = blnfldSaleComplete
                    End If
                    ' fldSaleInTender is a string column, not a Bit, so it follows the
                    ' Nothing-to-NULL rule for strings rather than the Boolean mapping.
                    If strfldSaleInTender Is Nothing Then
                        scInsertCommand.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scInsertCommand.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = strfldSaleInTender
                    End If
                    If decfldSaleTaxTotal Is Nothing Then
                        scInsertCommand.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = DBNull.Value
                    Else
                        scInsertCommand.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = decfldSaleTaxTotal
                    End If
                    ' The export flag and LastExportError further down are separate arguments.
                    ' This method writes whatever pair it is given, without relating one to the
                    ' other.
                    If blnfldSaleExported Is Nothing Then
                        scInsertCommand.Parameters.Add("@fldSaleExported", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        scInsertCommand.Parameters.Add("@fldSaleExported", SqlDbType.Bit).Value = blnfldSaleExported
                    End If

                    ' Notes follow the same string rule: Nothing gives NULL, and a zero-length
                    ' string is stored as it is.
                    If strSaleNotes Is Nothing Then
                        scInsertCommand.Parameters.Add("@SaleNotes", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        scInsertCommand.Parameters.Add("@SaleNotes", SqlDbType.VarChar).Value = strSaleNotes
                    End If
                    ' Unlike fldSaleDateTime, this column uses DateTime2, which accepts the full
                    ' range of .NET Date values at 100 ns precision, so neither rounding nor a
                    ' range failure applies. The value is written as given; no UTC conversion
                    ' happens here.
                    If dtSaleInTenderTimestampUtc Is Nothing Then
                        scInsertCommand.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2).Value = DBNull.Value
                    Else
                        scInsertCommand.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2).Value = dtSaleInTenderTimestampUtc
                    End If
                    ' Guid? arguments map to UniqueIdentifier. Only a Guid? without a value
                    ' becomes NULL.
                    If guidTableID Is Nothing Then
                        scInsertCommand.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        scInsertCommand.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier).Value = guidTableID
                    End If
                    If guidLoyaltyCardID Is Nothing Then
                        scInsertCommand.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        scInsertCommand.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier).Value = guidLoyaltyCardID
                    End If

                    ' LastExportError is the only string sent as NVarChar, so it keeps Unicode
                    ' text that the VarChar columns above may lose.
                    If strLastExportError Is Nothing Then
                        scInsertCommand.Parameters.Add("@LastExportError", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        scInsertCommand.Parameters.Add("@LastExportError", SqlDbType.NVarChar).Value = strLastExportError
                    End If

                    ' SmsOrderID uses a 32-bit Int, unlike the BigInt IDs above, which matches its
                    ' Integer? argument.
                    If intSmsOrderID Is Nothing Then
                        scInsertCommand.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        scInsertCommand.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = intSmsOrderID
                    End If

                    ' Runs the INSERT inside stTransaction and ignores the affected-row count. Any
                    ' constraint, conversion or timeout error surfaces here as an exception and is
                    ' handled below. The row stays uncommitted until the caller commits the
                    ' transaction.
                    scInsertCommand.ExecuteNonQuery()

                End Using

                'Select to get IDENTITY value.

                Using scGetIdentityCommand As New SqlCommand("SELECT @@Identity", scConnection, stTransaction)
                    ' This command must use the same connection and transaction as the INSERT.
                    ' @@Identity reports the last identity value generated in the session, so it
                    ' has to follow the insert with no other identity-generating statement run on
                    ' this connection in between.
                    scGetIdentityCommand.CommandTimeout = 60
                    ' ExecuteScalar returns the single value as an Object, and CLng converts it;
                    ' for example, a numeric 1042 becomes 1042L. If the session has generated no
                    ' identity, the result is DBNull and CLng throws InvalidCastException, which
                    ' the general Catch wraps like any other failure.
                    lngReturnValue = CLng(scGetIdentityCommand.ExecuteScalar())
                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException

                ' A thread abort is logged to the trace object and rethrown with a bare Throw.
                ' That keeps its type and stack, so the next Catch does not turn it into an
                ' ApplicationException.
                oPerformance.Exception(exThreadAbort)
                Throw

            Catch exError As Exception

                ' Any other failure, including a SqlException from either command, is logged
                ' first. Callers then see an ApplicationException whose message starts with the
                ' method and table name, followed by the original message, with the original
                ' exception as InnerException. Nothing is rolled back here, so the outcome of
                ' stTransaction stays with the caller.
                oPerformance.Exception(exError)
                Throw New ApplicationException("clsDbSales.Insert: Error inserting record to table ""Sales"": " & exError.Message, exError)

            End Try

            'Functions result.

            Return lngReturnValue

        End Using

    End Function

#End Region

#Region " Insert record with fldSaleID at beginning of fields "

    ''' <summary>
    ''' Insert record to table "Sales". Data parameter values reflect all table fields.
    ''' </summary>
    Friend Shared Sub Insert(scConnection As SqlConnection, stTransaction As SqlTransaction, lngfldSaleID As Long, dtfldSaleDateTime As Date, shtfldOperatorCode As Short?, lngfldCustomerID As Long, decfldSaleMoneyReceived As Decimal, lngfldDiscountResonID As Long?, lngfldDiscountTypeID As Long?, decfldSaleDiscount As Decimal?, strfldSaleInvoiceNumber As String, decfldSaleMarkDown As Decimal?, strfldSaleComputerName As String, lngfldSalesShiftID As Long?, decfldSaleGrandTotalEx As Decimal?, strfldSaleHoldComment As String, blnfldSaledHold As Boolean?, strfldSalePostcode As String, blnfldSaleComplete As Boolean?, strfldSaleInTender As String, decfldSaleTaxTotal As Decimal?, blnfldSaleExported As Boolean?, strSaleNotes As String, dtSaleInTenderTimestampUtc As Date?, guidTableID As Guid?, guidLoyaltyCardID As Guid?, strLastExportError As String, intSmsOrderID As Integer?)

        ' Uses the same trace scope as the Function overload. This overload returns nothing
        ' because the caller already knows the key it passes in lngfldSaleID.
        Using oPerformance As New modPerformance.TraceObject
            ' This overload has no local result, so there is no Return after the Try, and a
            ' failure leaves only through the Throw statements below.
            Try

                'Prepare Insert Command. 
                Dim insertCommand As String = "INSERT INTO [Sales] (" & _
                                    "[fldSaleID], " & _
                                    "[fldSaleDateTime], " & _
                                    "[fldOperatorCode], " & _
                                    "[fldCustomerID], " & _
                                    "[fldSaleMoneyReceived], " & _
                                    "[fldDiscountResonID], " & _
                                    "[fldDiscountTypeID], " & _
                                    "[fldSaleDiscount], " & _
                                    "[fldSaleInvoiceNumber], " & _
                                    "[fldSaleMarkDown], " & _
                                    "[fldSaleComputerName], " & _
                                    "[fldSalesShiftID], " & _
                                    "[fldSaleGrandTotalEx], " & _
                                    "[fldSaleHoldComment], " & _
                                    "[fldSaledHold], " & _
                                    "[fldSalePostcode], " & _
                                    "[fldSaleComplete], " & _
                                    "[fldSaleInTender], " & _
                                    "[fldSaleTaxTotal], " & _
                                    "[fldSaleExported], " & _
                                    "[SaleNotes], " & _
                                    "[SaleInTenderTimestampUtc], " & _
                                    "[TableID], " & _
                                    "[LoyaltyCardID], " & _
                                    "[LastExportError], " & _
                                    "[SmsOrderID]) " & _
                              "VALUES (" & _
                                    "@fldSaleID, " & _
                                    "@fldSaleDateTime, " & _
                                    "@fldOperatorCode, " & _
                                    "@fldCustomerID, " & _
                                    "@fldSaleMoneyReceived, " & _
                                    "@fldDiscountResonID, " & _
                                    "@fldDiscountTypeID, " & _
                                    "@fldSaleDiscount, " & _
                                    "@fldSaleInvoiceNumber, " & _
                                    "@fldSaleMarkDown, " & _
                                    "@fldSaleComputerName, " & _
                                    "@fldSalesShiftID, " & _
                                    "@fldSaleGrandTotalEx, " & _
                                    "@fldSaleHoldComment, " & _
                                    "@fldSaledHold, " & _
                                    "@fldSalePostcode, " & _
                                    "@fldSaleComplete, " & _
                                    "@fldSaleInTender, " & _
                                    "@fldSaleTaxTotal, " & _
                                    "@fldSaleExported, " & _
                                    "@SaleNotes, " & _
                                    "@SaleInTenderTimestampUtc, " & _
                                    "@TableID, " & _
                                    "@LoyaltyCardID, " & _
                                    "@LastExportError, " & _
                                    "@SmsOrderID)"

                'Execute Insert Command. 
                Using insertCommandObject As New SqlCommand(insertCommand, scConnection, stTransaction)

                    ' The 60-second limit matches the other overload, and a timeout is handled the
                    ' same way.
                    insertCommandObject.CommandTimeout = 60
                    ' The key the caller supplies comes first in both lists, giving 26 columns and
                    ' 26 placeholders. If fldSaleID is an identity column, SQL Server accepts an
                    ' explicit value only while IDENTITY_INSERT is on for Sales in this session,
                    ' so the caller must arrange that beforehand. A value already used in a unique
                    ' key makes ExecuteNonQuery fail.
                    insertCommandObject.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = lngfldSaleID
                    ' This parameter is as in the Function overload: legacy DateTime with rounding
                    ' of about 3 ms, and an unset Date fails on execute.
                    insertCommandObject.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = dtfldSaleDateTime
                    ' From here the parameters match the Function overload, including the NULL
                    ' mapping, the SQL types and the choice between VarChar and NVarChar. A column
                    ' change must be made in both methods to keep them in step.
                    If shtfldOperatorCode Is Nothing Then
                        insertCommandObject.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = DBNull.Value
                    Else
                        insertCommandObject.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    End If
                    ' These two values again have no NULL path, so every call must supply a real
                    ' customer ID and amount received.
                    insertCommandObject.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID
                    insertCommandObject.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = decfldSaleMoneyReceived
                    If lngfldDiscountResonID Is Nothing Then
                        insertCommandObject.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        insertCommandObject.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
                    End If
                    If lngfldDiscountTypeID Is Nothing Then
                        insertCommandObject.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        insertCommandObject.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = lngfldDiscountTypeID
                    End If
                    If decfldSaleDiscount Is Nothing Then
                        insertCommandObject.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = DBNull.Value
                    Else
                        insertCommandObject.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = decfldSaleDiscount
                    End If
                    If strfldSaleInvoiceNumber Is Nothing Then
                        insertCommandObject.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        insertCommandObject.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = strfldSaleInvoiceNumber
                    End If
                    If decfldSaleMarkDown Is Nothing Then
                        insertCommandObject.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = DBNull.Value
                    Else
                        insertCommandObject.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = decfldSaleMarkDown
                    End If
                    If strfldSaleComputerName Is Nothing Then
                        insertCommandObject.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        insertCommandObject.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = strfldSaleComputerName
                    End If
                    If lngfldSalesShiftID Is Nothing Then
                        insertCommandObject.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        insertCommandObject.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
                    End If
                    If decfldSaleGrandTotalEx Is Nothing Then
                        insertCommandObject.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = DBNull.Value
                    Else
                        insertCommandObject.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = decfldSaleGrandTotalEx
                    End If
                    If strfldSaleHoldComment Is Nothing Then
                        insertCommandObject.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        insertCommandObject.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = strfldSaleHoldComment
                    End If
                    If blnfldSaledHold Is Nothing Then
                        insertCommandObject.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        insertCommandObject.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = blnfldSaledHold
                    End If
                    If strfldSalePostcode Is Nothing Then
                        insertCommandObject.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        insertCommandObject.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = strfldSalePostcode
                    End If
                    If blnfldSaleComplete Is Nothing Then
                        insertCommandObject.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        insertCommandObject.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = blnfldSaleComplete
                    End If
                    If strfldSaleInTender Is Nothing Then
                        insertCommandObject.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        insertCommandObject.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = strfldSaleInTender
                    End If
                    If decfldSaleTaxTotal Is Nothing Then
                        insertCommandObject.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = DBNull.Value
                    Else
                        insertCommandObject.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = decfldSaleTaxTotal
                    End If
                    If blnfldSaleExported Is Nothing Then
                        insertCommandObject.Parameters.Add("@fldSaleExported", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        insertCommandObject.Parameters.Add("@fldSaleExported", SqlDbType.Bit).Value = blnfldSaleExported
                    End If

                    If strSaleNotes Is Nothing Then
                        insertCommandObject.Parameters.Add("@SaleNotes", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        insertCommandObject.Parameters.Add("@SaleNotes", SqlDbType.VarChar).Value = strSaleNotes
                    End If
                    ' DateTime2 again keeps the full value, while fldSaleDateTime above is rounded
                    ' by the older DateTime type. The two timestamps can therefore differ in
                    ' precision for the same moment.
                    If dtSaleInTenderTimestampUtc Is Nothing Then
                        insertCommandObject.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2).Value = DBNull.Value
                    Else
                        insertCommandObject.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2).Value = dtSaleInTenderTimestampUtc
                    End If
                    If guidTableID Is Nothing Then
                        insertCommandObject.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        insertCommandObject.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier).Value = guidTableID
                    End If
                    If guidLoyaltyCardID Is Nothing Then
                        insertCommandObject.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        insertCommandObject.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier).Value = guidLoyaltyCardID
                    End If

                    ' As in the other overload, only this string is sent as Unicode NVarChar.
                    If strLastExportError Is Nothing Then
                        insertCommandObject.Parameters.Add("@LastExportError", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        insertCommandObject.Parameters.Add("@LastExportError", SqlDbType.NVarChar).Value = strLastExportError
                    End If

                    ' An Integer? without a value gives NULL; otherwise its 32-bit value is sent
                    ' as Int.
                    If intSmsOrderID Is Nothing Then
                        insertCommandObject.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        insertCommandObject.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = intSmsOrderID
                    End If
                    ' Executes in stTransaction. Unlike the Function overload, no identity is read
                    ' back, so the insert is the only statement this method runs on the
                    ' connection.
                    insertCommandObject.ExecuteNonQuery()

                End Using

            Catch exThreadAbort As System.Threading.ThreadAbortException

                ' As in the Function overload, a thread abort is logged and rethrown unchanged
                ' instead of being wrapped.
                oPerformance.Exception(exThreadAbort)
                Throw

            Catch exError As Exception

                ' Any other error is logged and wrapped with the same message prefix as the
                ' Function overload, so the text alone does not tell the two overloads apart. The
                ' original exception stays available as InnerException, and the transaction is
                ' left for the caller to roll back or commit.
                oPerformance.Exception(exError)
                Throw New ApplicationException("clsDbSales.Insert: Error inserting record to table ""Sales"": " & exError.Message, exError)

            End Try

        End Using

    End Sub

#End Region

End Class

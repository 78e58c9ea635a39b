' Writes one new row to the Sales table through an already opened SqlConnection, in three ways.
' Insert takes each column as a separate argument and turns every Nothing into DBNull.Value.
' InsertManualKeys and InsertAutoKeys read the same columns from a clsDrSales row by the FieldName
' names. InsertAutoKeys leaves fldSaleID to the database, then reads it back with a second command
' on the same connection and writes it into the row. All three run inside a
' modPerformance.TraceObject, hand any failure to it, and then either rethrow a
' ThreadAbortException unchanged or wrap any other exception in an ApplicationException; none of
' them opens, closes or commits anything on the connection.
Imports System.Data.SqlClient

Partial Public NotInheritable Class clsDbSales

#Region "FIELD NAMES"
    'Read-only name string, intended for use in setting and reading the field values in clsDrSales
#End Region

#Region "INSERT"

    'Insert row for fully specified values
    Friend Shared Sub Insert(ByVal scConnection As SqlConnection, ByVal lngfldSaleID As Long, ByVal dtfldSaleDateTime As Date, ByVal shtfldOperatorCode As Short?, ByVal lngfldCustomerID As Long, ByVal decfldSaleMoneyReceived As Decimal, ByVal lngfldDiscountResonID As Long?, ByVal lngfldDiscountTypeID As Long?, ByVal decfldSaleDiscount As Decimal?, ByVal strfldSaleInvoiceNumber As String, ByVal decfldSaleMarkDown As Decimal?, ByVal strfldSaleComputerName As String, ByVal lngfldSalesShiftID As Long?, ByVal decfldSaleGrandTotalEx As Decimal?, ByVal strfldSaleHoldComment As String, ByVal blnfldSaledHold As Boolean?, ByVal strfldSalePostcode As String, ByVal blnfldSaleComplete As Boolean?, ByVal strfldSaleInTender As String, ByVal decfldSaleTaxTotal As Decimal?, ByVal blnfldSaleExported As Boolean?, ByVal strSaleNotes As String, ByVal dtSaleInTenderTimestampUtc As Date?, ByVal guidTableID As Guid?, ByVal guidLoyaltyCardID As Guid?, ByVal strLastExportError As String, ByVal intSmsOrderID As Int32?)
        ' Each argument maps to one Sales column. The Long, Date and Decimal arguments without ?
        ' can't be Nothing, so fldSaleID, fldSaleDateTime, fldCustomerID and fldSaleMoneyReceived
        ' always go as values: a customer ID of 0 is stored as 0, not NULL. The caller chooses
        ' fldSaleID, so it must not clash with an existing key. The trace object is disposed when
        ' the Using block ends, after any exception has been handed to it.
        Using Trace As modPerformance.TraceObject = New modPerformance.TraceObject
            Try
                ' The column list and the VALUES list must stay in step, 26 entries each. A
                ' parameter named here but never added below fails at execution with a
                ' SqlException, which the general handler then wraps.
                Dim strSql As String = "INSERT INTO [Sales] " _
                 & "([fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID]) " _
                 & "VALUES (@fldSaleID, @fldSaleDateTime, @fldOperatorCode, @fldCustomerID, @fldSaleMoneyReceived, @fldDiscountResonID, @fldDiscountTypeID, @fldSaleDiscount, @fldSaleInvoiceNumber, @fldSaleMarkDown, @fldSaleComputerName, @fldSalesShiftID, @fldSaleGrandTotalEx, @fldSaleHoldComment, @fldSaledHold, @fldSalePostcode, @fldSaleComplete, @fldSaleInTender, @fldSaleTaxTotal, @fldSaleExported, @SaleNotes, @SaleInTenderTimestampUtc, @TableID, @LoyaltyCardID, @LastExportError, @SmsOrderID)"
                ' The command gets no Transaction, so scConnection must already be open and must
                ' not carry a pending local SqlTransaction, because SqlClient rejects the command
                ' in either case. Parameters are bound by name, so the order of the Add calls
                ' below need not match the column list.
                Using comThis As SqlCommand = New SqlCommand(strSql, scConnection)
                    ' Sixty seconds, double the SqlCommand default of thirty, before the wait for
                    ' the server is abandoned with an exception.
                    comThis.CommandTimeout = 60
                    ' SqlDbType.BigInt takes the full Long range, so any lngfldSaleID passes this
                    ' binding unchanged.
                    comThis.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = lngfldSaleID
                    ' SqlDbType.DateTime only holds dates from 1 January 1753. An unset Date (VB's
                    ' Nothing, 1 January 0001) therefore fails when the command runs, whereas
                    ' SaleInTenderTimestampUtc uses DateTime2 and would accept it.
                    comThis.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = dtfldSaleDateTime
                    ' Each nullable argument is tested before binding because SqlClient treats a
                    ' parameter whose Value is Nothing as not supplied, and the INSERT fails.
                    ' DBNull.Value sends SQL NULL instead. Example: Nothing gives NULL in
                    ' fldOperatorCode, while 3 is boxed as a Short and stored as 3.
                    If shtfldOperatorCode Is Nothing Then
                        comThis.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = DBNull.Value
                    Else
                        comThis.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = shtfldOperatorCode
                    End If
                    comThis.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = lngfldCustomerID
                    ' A Decimal outside the SQL money range fails when the command executes and
                    ' reaches the caller as the wrapped ApplicationException.
                    comThis.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = decfldSaleMoneyReceived
                    If lngfldDiscountResonID Is Nothing Then
                        comThis.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        comThis.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = lngfldDiscountResonID
                    End If
                    If lngfldDiscountTypeID Is Nothing Then
                        comThis.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        comThis.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = lngfldDiscountTypeID
                    End If
                    If decfldSaleDiscount Is Nothing Then
                        comThis.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = DBNull.Value
                    Else
                        comThis.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = decfldSaleDiscount
                    End If
                    ' Only Nothing becomes NULL: an empty string is not Nothing, so "" is stored
                    ' as an empty invoice number. No Size is set on the VarChar parameters, so
                    ' each takes its length from the value passed.
                    If strfldSaleInvoiceNumber Is Nothing Then
                        comThis.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        comThis.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = strfldSaleInvoiceNumber
                    End If
                    If decfldSaleMarkDown Is Nothing Then
                        comThis.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = DBNull.Value
                    Else
                        comThis.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = decfldSaleMarkDown
                    End If
                    If strfldSaleComputerName Is Nothing Then
                        comThis.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        comThis.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = strfldSaleComputerName
                    End If
                    If lngfldSalesShiftID Is Nothing Then
                        comThis.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = DBNull.Value
                    Else
                        comThis.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = lngfldSalesShiftID
                    End If
                    If decfldSaleGrandTotalEx Is Nothing Then
                        comThis.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = DBNull.Value
                    Else
                        comThis.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = decfldSaleGrandTotalEx
                    End If
                    If strfldSaleHoldComment Is Nothing Then
                        comThis.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        comThis.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = strfldSaleHoldComment
                    End If
                    If blnfldSaledHold Is Nothing Then
                        comThis.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        comThis.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = blnfldSaledHold
                    End If
                    If strfldSalePostcode Is Nothing Then
                        comThis.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        comThis.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = strfldSalePostcode
                    End If
                    If blnfldSaleComplete Is Nothing Then
                        comThis.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        comThis.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = blnfldSaleComplete
                    End If
                    If strfldSaleInTender Is Nothing Then
                        comThis.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        comThis.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = strfldSaleInTender
                    End If
                    If decfldSaleTaxTotal Is Nothing Then
                        comThis.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = DBNull.Value
                    Else
                        comThis.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = decfldSaleTaxTotal
                    End If
                    If blnfldSaleExported Is Nothing Then
                        comThis.Parameters.Add("@fldSaleExported", SqlDbType.Bit).Value = DBNull.Value
                    Else
                        comThis.Parameters.Add("@fldSaleExported", SqlDbType.Bit).Value = blnfldSaleExported
                    End If
                    If strSaleNotes Is Nothing Then
                        comThis.Parameters.Add("@SaleNotes", SqlDbType.VarChar).Value = DBNull.Value
                    Else
                        comThis.Parameters.Add("@SaleNotes", SqlDbType.VarChar).Value = strSaleNotes
                    End If
                    ' DateTime2, unlike the DateTime used for fldSaleDateTime, covers dates back
                    ' to year 1, so any Date value in the argument can be bound here.
                    If dtSaleInTenderTimestampUtc Is Nothing Then
                        comThis.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2).Value = DBNull.Value
                    Else
                        comThis.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2).Value = dtSaleInTenderTimestampUtc
                    End If
                    ' A Guid? holding Guid.Empty is not Nothing, so it is stored as that value
                    ' rather than as NULL.
                    If guidTableID Is Nothing Then
                        comThis.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        comThis.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier).Value = guidTableID
                    End If
                    If guidLoyaltyCardID Is Nothing Then
                        comThis.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier).Value = DBNull.Value
                    Else
                        comThis.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier).Value = guidLoyaltyCardID
                    End If
                    If strLastExportError Is Nothing Then
                        ' This is the only Unicode string parameter. The other text columns go as
                        ' VarChar, so their values are sent as non-Unicode text.
                        comThis.Parameters.Add("@LastExportError", SqlDbType.NVarChar).Value = DBNull.Value
                    Else
                        comThis.Parameters.Add("@LastExportError", SqlDbType.NVarChar).Value = strLastExportError
                    End If
                    ' SqlDbType.Int matches the Int32 range of intSmsOrderID, so a present value
                    ' binds without narrowing.
                    If intSmsOrderID Is Nothing Then
                        comThis.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = DBNull.Value
                    Else
                        comThis.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = intSmsOrderID
                    End If
                    ' Runs the single INSERT. The row count it returns is discarded and nothing is
                    ' read back.
                    comThis.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' ThreadAbortException is caught ahead of the general handler so it is never
                ' wrapped. It is handed to the trace object and rethrown with Throw, which keeps
                ' its type and stack trace.
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                Trace.Exception(ex)
                ' Every other failure is wrapped in an ApplicationException, whether it comes from
                ' connection state, a value out of range or a SQL error. The message names the
                ' method and repeats the original text, and the original exception is kept as
                ' InnerException.
                Throw New ApplicationException("clsDbSales.Insert: Error inserting record to table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    'Insert row using values from drRow
    'Updates drRow fldSaleID auto key on insert
    Friend Shared Sub InsertAutoKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrSales)
        ' fldSaleID is left out of the column list so the database supplies it. Every other value
        ' is taken from drRow.Item with no Nothing-to-DBNull step, so a missing value in the row
        ' must already be DBNull.Value, or the statement fails as not supplied.
        Using Trace As modPerformance.TraceObject = New modPerformance.TraceObject
            Try
                ' 25 columns here, one fewer than Insert, because fldSaleID is omitted.
                Dim strSql As String = "INSERT INTO [Sales] " _
                 & "([fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID]) " _
                 & "VALUES (@fldSaleDateTime, @fldOperatorCode, @fldCustomerID, @fldSaleMoneyReceived, @fldDiscountResonID, @fldDiscountTypeID, @fldSaleDiscount, @fldSaleInvoiceNumber, @fldSaleMarkDown, @fldSaleComputerName, @fldSalesShiftID, @fldSaleGrandTotalEx, @fldSaleHoldComment, @fldSaledHold, @fldSalePostcode, @fldSaleComplete, @fldSaleInTender, @fldSaleTaxTotal, @fldSaleExported, @SaleNotes, @SaleInTenderTimestampUtc, @TableID, @LoyaltyCardID, @LastExportError, @SmsOrderID)"
                Using comThis As SqlCommand = New SqlCommand(strSql, scConnection)
                    comThis.CommandTimeout = 60
                    ' The SqlDbType on each parameter, not the type held in drRow, decides how the
                    ' value is sent. A row value that can't be converted to that type fails at
                    ' execution.
                    comThis.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = drRow.Item(FieldNamefldSaleDateTime)
                    comThis.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow.Item(FieldNamefldOperatorCode)
                    comThis.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldCustomerID)
                    comThis.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = drRow.Item(FieldNamefldSaleMoneyReceived)
                    comThis.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldDiscountResonID)
                    comThis.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldDiscountTypeID)
                    comThis.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = drRow.Item(FieldNamefldSaleDiscount)
                    comThis.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSaleInvoiceNumber)
                    comThis.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = drRow.Item(FieldNamefldSaleMarkDown)
                    comThis.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSaleComputerName)
                    comThis.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldSalesShiftID)
                    comThis.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = drRow.Item(FieldNamefldSaleGrandTotalEx)
                    comThis.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSaleHoldComment)
                    comThis.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = drRow.Item(FieldNamefldSaledHold)
                    comThis.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSalePostcode)
                    comThis.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = drRow.Item(FieldNamefldSaleComplete)
                    comThis.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSaleInTender)
                    comThis.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = drRow.Item(FieldNamefldSaleTaxTotal)
                    comThis.Parameters.Add("@fldSaleExported", SqlDbType.Bit).Value = drRow.Item(FieldNamefldSaleExported)
                    comThis.Parameters.Add("@SaleNotes", SqlDbType.VarChar).Value = drRow.Item(FieldNameSaleNotes)
                    comThis.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2).Value = drRow.Item(FieldNameSaleInTenderTimestampUtc)
                    comThis.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNameTableID)
                    comThis.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNameLoyaltyCardID)
                    comThis.Parameters.Add("@LastExportError", SqlDbType.NVarChar).Value = drRow.Item(FieldNameLastExportError)
                    comThis.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = drRow.Item(FieldNameSmsOrderID)
                    ' Must finish before the identity is read. If it throws, the SELECT below is
                    ' skipped and drRow keeps its previous fldSaleID.
                    comThis.ExecuteNonQuery()
                End Using
                ' @@Identity returns the last identity value created on this connection. It
                ' therefore runs on scConnection straight after the insert, with no other insert
                ' on that connection in between.
                Using comLastID As SqlCommand = New SqlCommand("SELECT @@Identity", scConnection)
                    comLastID.CommandTimeout = 60
                    ' ExecuteScalar returns an Object, which is written into drRow without
                    ' conversion. This assignment is the only way the caller learns the new key.
                    drRow.Item(FieldNamefldSaleID) = comLastID.ExecuteScalar()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' Same handling as Insert: the ThreadAbortException is passed to the trace object
                ' and rethrown unwrapped.
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                ' A failure here may come from either command. If the SELECT fails, the row has
                ' already been inserted but drRow has not received its key.
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbSales.InsertAutoKeys: Error inserting record to table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

    'Insert row using values from drRow
    Friend Shared Sub InsertManualKeys(ByVal scConnection As SqlConnection, ByVal drRow As clsDrSales)
        ' Builds the same statement as Insert, but every value, fldSaleID included, is read from
        ' drRow. The caller must set fldSaleID in the row beforehand, and drRow is left unchanged
        ' afterwards.
        Using Trace As modPerformance.TraceObject = New modPerformance.TraceObject
            Try
                Dim strSql As String = "INSERT INTO [Sales] " _
                 & "([fldSaleID], [fldSaleDateTime], [fldOperatorCode], [fldCustomerID], [fldSaleMoneyReceived], [fldDiscountResonID], [fldDiscountTypeID], [fldSaleDiscount], [fldSaleInvoiceNumber], [fldSaleMarkDown], [fldSaleComputerName], [fldSalesShiftID], [fldSaleGrandTotalEx], [fldSaleHoldComment], [fldSaledHold], [fldSalePostcode], [fldSaleComplete], [fldSaleInTender], [fldSaleTaxTotal], [fldSaleExported], [SaleNotes], [SaleInTenderTimestampUtc], [TableID], [LoyaltyCardID], [LastExportError], [SmsOrderID]) " _
                 & "VALUES (@fldSaleID, @fldSaleDateTime, @fldOperatorCode, @fldCustomerID, @fldSaleMoneyReceived, @fldDiscountResonID, @fldDiscountTypeID, @fldSaleDiscount, @fldSaleInvoiceNumber, @fldSaleMarkDown, @fldSaleComputerName, @fldSalesShiftID, @fldSaleGrandTotalEx, @fldSaleHoldComment, @fldSaledHold, @fldSalePostcode, @fldSaleComplete, @fldSaleInTender, @fldSaleTaxTotal, @fldSaleExported, @SaleNotes, @SaleInTenderTimestampUtc, @TableID, @LoyaltyCardID, @LastExportError, @SmsOrderID)"
                ' Command timeout and connection rules match Insert: the connection must be open
                ' and must not be in a pending local transaction.
                Using comThis As SqlCommand = New SqlCommand(strSql, scConnection)
                    comThis.CommandTimeout = 60
                    ' The key is taken from the row as it stands; unlike InsertAutoKeys, nothing
                    ' is read back after the insert.
                    comThis.Parameters.Add("@fldSaleID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldSaleID)
                    comThis.Parameters.Add("@fldSaleDateTime", SqlDbType.DateTime).Value = drRow.Item(FieldNamefldSaleDateTime)
                    comThis.Parameters.Add("@fldOperatorCode", SqlDbType.SmallInt).Value = drRow.Item(FieldNamefldOperatorCode)
                    comThis.Parameters.Add("@fldCustomerID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldCustomerID)
                    comThis.Parameters.Add("@fldSaleMoneyReceived", SqlDbType.Money).Value = drRow.Item(FieldNamefldSaleMoneyReceived)
                    comThis.Parameters.Add("@fldDiscountResonID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldDiscountResonID)
                    comThis.Parameters.Add("@fldDiscountTypeID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldDiscountTypeID)
                    comThis.Parameters.Add("@fldSaleDiscount", SqlDbType.Money).Value = drRow.Item(FieldNamefldSaleDiscount)
                    comThis.Parameters.Add("@fldSaleInvoiceNumber", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSaleInvoiceNumber)
                    comThis.Parameters.Add("@fldSaleMarkDown", SqlDbType.Money).Value = drRow.Item(FieldNamefldSaleMarkDown)
                    comThis.Parameters.Add("@fldSaleComputerName", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSaleComputerName)
                    comThis.Parameters.Add("@fldSalesShiftID", SqlDbType.BigInt).Value = drRow.Item(FieldNamefldSalesShiftID)
                    comThis.Parameters.Add("@fldSaleGrandTotalEx", SqlDbType.Money).Value = drRow.Item(FieldNamefldSaleGrandTotalEx)
                    comThis.Parameters.Add("@fldSaleHoldComment", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSaleHoldComment)
                    comThis.Parameters.Add("@fldSaledHold", SqlDbType.Bit).Value = drRow.Item(FieldNamefldSaledHold)
                    comThis.Parameters.Add("@fldSalePostcode", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSalePostcode)
                    comThis.Parameters.Add("@fldSaleComplete", SqlDbType.Bit).Value = drRow.Item(FieldNamefldSaleComplete)
                    comThis.Parameters.Add("@fldSaleInTender", SqlDbType.VarChar).Value = drRow.Item(FieldNamefldSaleInTender)
                    comThis.Parameters.Add("@fldSaleTaxTotal", SqlDbType.Money).Value = drRow.Item(FieldNamefldSaleTaxTotal)
                    comThis.Parameters.Add("@fldSaleExported", SqlDbType.Bit).Value = drRow.Item(FieldNamefldSaleExported)
                    comThis.Parameters.Add("@SaleNotes", SqlDbType.VarChar).Value = drRow.Item(FieldNameSaleNotes)
                    comThis.Parameters.Add("@SaleInTenderTimestampUtc", SqlDbType.DateTime2).Value = drRow.Item(FieldNameSaleInTenderTimestampUtc)
                    comThis.Parameters.Add("@TableID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNameTableID)
                    comThis.Parameters.Add("@LoyaltyCardID", SqlDbType.UniqueIdentifier).Value = drRow.Item(FieldNameLoyaltyCardID)
                    comThis.Parameters.Add("@LastExportError", SqlDbType.NVarChar).Value = drRow.Item(FieldNameLastExportError)
                    comThis.Parameters.Add("@SmsOrderID", SqlDbType.Int).Value = drRow.Item(FieldNameSmsOrderID)
                    ' Single INSERT; the returned row count is discarded.
                    comThis.ExecuteNonQuery()
                End Using
            Catch ex As Threading.ThreadAbortException
                ' ThreadAbortException is passed to the trace object and rethrown unwrapped, ahead
                ' of the general handler.
                Trace.Exception(ex)
                Throw
            Catch ex As Exception
                ' Any other failure is handed to the trace object and then wrapped with the
                ' original message and the original exception as InnerException.
                Trace.Exception(ex)
                Throw New ApplicationException("clsDbSales.Insert: Error inserting record to table ""Sales"": " & ex.Message, ex)
            End Try
        End Using
    End Sub

#End Region

End Class
